Namespace Ve_Cot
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lstColumn = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.tpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.bOpenProject = New System.Windows.Forms.Button()
        Me.bSaveProject = New System.Windows.Forms.Button()
        Me.bSaveAsProject = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.bAddColumn = New System.Windows.Forms.Button()
        Me.bDeleteColumn = New System.Windows.Forms.Button()
        Me.bCopyColumn = New System.Windows.Forms.Button()
        Me.bEditColumn = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.bEditStories = New System.Windows.Forms.Button()
        Me.bNewPlan = New System.Windows.Forms.Button()
        Me.bToTop = New System.Windows.Forms.Button()
        Me.bToUp = New System.Windows.Forms.Button()
        Me.bToDown = New System.Windows.Forms.Button()
        Me.bToBottom = New System.Windows.Forms.Button()
        Me.bDrawing = New System.Windows.Forms.Button()
        Me.bLoadPlan = New System.Windows.Forms.Button()
        Me.picDetail = New System.Windows.Forms.PictureBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lbStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.btn_In_AutoCAD = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstColumn
        '
        Me.lstColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstColumn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TableLayoutPanel2.SetColumnSpan(Me.lstColumn, 2)
        Me.lstColumn.FormattingEnabled = True
        Me.lstColumn.Location = New System.Drawing.Point(2, 222)
        Me.lstColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.lstColumn.Name = "lstColumn"
        Me.TableLayoutPanel2.SetRowSpan(Me.lstColumn, 7)
        Me.lstColumn.Size = New System.Drawing.Size(100, 351)
        Me.lstColumn.TabIndex = 5
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 162.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelMain, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 31)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(751, 579)
        Me.TableLayoutPanel1.TabIndex = 71
        '
        'PanelMain
        '
        Me.PanelMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PanelMain.AutoScroll = True
        Me.PanelMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelMain.Controls.Add(Me.tpMain)
        Me.PanelMain.Location = New System.Drawing.Point(164, 2)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(585, 575)
        Me.PanelMain.TabIndex = 10
        '
        'tpMain
        '
        Me.tpMain.AutoScroll = True
        Me.tpMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tpMain.ColumnCount = 2
        Me.tpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.tpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpMain.Location = New System.Drawing.Point(0, 0)
        Me.tpMain.Margin = New System.Windows.Forms.Padding(0)
        Me.tpMain.Name = "tpMain"
        Me.tpMain.RowCount = 2
        Me.tpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.tpMain.Size = New System.Drawing.Size(581, 571)
        Me.tpMain.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.Controls.Add(Me.bOpenProject, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lstColumn, 0, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.bSaveProject, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.bSaveAsProject, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.bEditStories, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.bNewPlan, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.bToTop, 2, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.bToUp, 2, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.bToDown, 2, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.bToBottom, 2, 11)
        Me.TableLayoutPanel2.Controls.Add(Me.bDrawing, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.bLoadPlan, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.btn_In_AutoCAD, 1, 4)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(2, 2)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 15
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 6.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 13.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 13.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(158, 575)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'bOpenProject
        '
        Me.bOpenProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bOpenProject.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bOpenProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bOpenProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOpenProject.ForeColor = System.Drawing.Color.Black
        Me.bOpenProject.Image = Global.vallavan.My.Resources.Resources.Open2
        Me.bOpenProject.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bOpenProject.Location = New System.Drawing.Point(2, 2)
        Me.bOpenProject.Margin = New System.Windows.Forms.Padding(2)
        Me.bOpenProject.Name = "bOpenProject"
        Me.bOpenProject.Size = New System.Drawing.Size(48, 53)
        Me.bOpenProject.TabIndex = 63
        Me.bOpenProject.Text = "Open"
        Me.bOpenProject.UseVisualStyleBackColor = False
        '
        'bSaveProject
        '
        Me.bSaveProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bSaveProject.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bSaveProject.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.bSaveProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSaveProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSaveProject.ForeColor = System.Drawing.Color.Black
        Me.bSaveProject.Image = Global.vallavan.My.Resources.Resources.save2
        Me.bSaveProject.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bSaveProject.Location = New System.Drawing.Point(54, 2)
        Me.bSaveProject.Margin = New System.Windows.Forms.Padding(2)
        Me.bSaveProject.Name = "bSaveProject"
        Me.bSaveProject.Size = New System.Drawing.Size(48, 53)
        Me.bSaveProject.TabIndex = 65
        Me.bSaveProject.Text = "Save"
        Me.bSaveProject.UseVisualStyleBackColor = False
        '
        'bSaveAsProject
        '
        Me.bSaveAsProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bSaveAsProject.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bSaveAsProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSaveAsProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSaveAsProject.ForeColor = System.Drawing.Color.Black
        Me.bSaveAsProject.Image = Global.vallavan.My.Resources.Resources.save_as2
        Me.bSaveAsProject.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bSaveAsProject.Location = New System.Drawing.Point(106, 2)
        Me.bSaveAsProject.Margin = New System.Windows.Forms.Padding(2)
        Me.bSaveAsProject.Name = "bSaveAsProject"
        Me.bSaveAsProject.Size = New System.Drawing.Size(50, 53)
        Me.bSaveAsProject.TabIndex = 67
        Me.bSaveAsProject.Text = "Save As"
        Me.bSaveAsProject.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 5)
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.bAddColumn, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.bDeleteColumn, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.bCopyColumn, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.bEditColumn, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 189)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(158, 26)
        Me.TableLayoutPanel3.TabIndex = 71
        '
        'bAddColumn
        '
        Me.bAddColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bAddColumn.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bAddColumn.ForeColor = System.Drawing.Color.LawnGreen
        Me.bAddColumn.Location = New System.Drawing.Point(2, 2)
        Me.bAddColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.bAddColumn.Name = "bAddColumn"
        Me.bAddColumn.Size = New System.Drawing.Size(35, 22)
        Me.bAddColumn.TabIndex = 74
        Me.bAddColumn.Text = "Add"
        Me.bAddColumn.UseVisualStyleBackColor = False
        '
        'bDeleteColumn
        '
        Me.bDeleteColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bDeleteColumn.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDeleteColumn.ForeColor = System.Drawing.Color.Red
        Me.bDeleteColumn.Location = New System.Drawing.Point(119, 2)
        Me.bDeleteColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.bDeleteColumn.Name = "bDeleteColumn"
        Me.bDeleteColumn.Size = New System.Drawing.Size(37, 22)
        Me.bDeleteColumn.TabIndex = 73
        Me.bDeleteColumn.Text = "Del"
        Me.bDeleteColumn.UseVisualStyleBackColor = False
        '
        'bCopyColumn
        '
        Me.bCopyColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bCopyColumn.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bCopyColumn.ForeColor = System.Drawing.Color.White
        Me.bCopyColumn.Location = New System.Drawing.Point(80, 2)
        Me.bCopyColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.bCopyColumn.Name = "bCopyColumn"
        Me.bCopyColumn.Size = New System.Drawing.Size(35, 22)
        Me.bCopyColumn.TabIndex = 71
        Me.bCopyColumn.Text = "Copy"
        Me.bCopyColumn.UseVisualStyleBackColor = False
        '
        'bEditColumn
        '
        Me.bEditColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bEditColumn.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bEditColumn.ForeColor = System.Drawing.Color.White
        Me.bEditColumn.Location = New System.Drawing.Point(41, 2)
        Me.bEditColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.bEditColumn.Name = "bEditColumn"
        Me.bEditColumn.Size = New System.Drawing.Size(35, 22)
        Me.bEditColumn.TabIndex = 70
        Me.bEditColumn.Text = "Edit"
        Me.bEditColumn.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.BackgroundImage = Global.vallavan.My.Resources.Resources.setting_icon_png_11
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(106, 64)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 53)
        Me.Button1.TabIndex = 69
        Me.Button1.Text = "Nhóm"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'bEditStories
        '
        Me.bEditStories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bEditStories.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bEditStories.BackgroundImage = Global.vallavan.My.Resources.Resources._1edit
        Me.bEditStories.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bEditStories.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bEditStories.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bEditStories.ForeColor = System.Drawing.Color.Black
        Me.bEditStories.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bEditStories.Location = New System.Drawing.Point(54, 64)
        Me.bEditStories.Margin = New System.Windows.Forms.Padding(2)
        Me.bEditStories.Name = "bEditStories"
        Me.bEditStories.Size = New System.Drawing.Size(48, 53)
        Me.bEditStories.TabIndex = 68
        Me.bEditStories.Text = "Tầng"
        Me.bEditStories.UseVisualStyleBackColor = False
        '
        'bNewPlan
        '
        Me.bNewPlan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bNewPlan.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bNewPlan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bNewPlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bNewPlan.ForeColor = System.Drawing.Color.Black
        Me.bNewPlan.Image = Global.vallavan.My.Resources.Resources.new2
        Me.bNewPlan.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bNewPlan.Location = New System.Drawing.Point(2, 64)
        Me.bNewPlan.Margin = New System.Windows.Forms.Padding(2)
        Me.bNewPlan.Name = "bNewPlan"
        Me.bNewPlan.Size = New System.Drawing.Size(48, 53)
        Me.bNewPlan.TabIndex = 64
        Me.bNewPlan.Text = "New"
        Me.bNewPlan.UseVisualStyleBackColor = False
        '
        'bToTop
        '
        Me.bToTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bToTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bToTop.ForeColor = System.Drawing.SystemColors.Control
        Me.bToTop.Location = New System.Drawing.Point(106, 222)
        Me.bToTop.Margin = New System.Windows.Forms.Padding(2)
        Me.bToTop.Name = "bToTop"
        Me.bToTop.Size = New System.Drawing.Size(50, 22)
        Me.bToTop.TabIndex = 75
        Me.bToTop.Text = "Top"
        Me.bToTop.UseVisualStyleBackColor = False
        '
        'bToUp
        '
        Me.bToUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bToUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bToUp.ForeColor = System.Drawing.SystemColors.Control
        Me.bToUp.Location = New System.Drawing.Point(106, 248)
        Me.bToUp.Margin = New System.Windows.Forms.Padding(2)
        Me.bToUp.Name = "bToUp"
        Me.bToUp.Size = New System.Drawing.Size(50, 22)
        Me.bToUp.TabIndex = 76
        Me.bToUp.Text = "Up"
        Me.bToUp.UseVisualStyleBackColor = False
        '
        'bToDown
        '
        Me.bToDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bToDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bToDown.ForeColor = System.Drawing.SystemColors.Control
        Me.bToDown.Location = New System.Drawing.Point(106, 274)
        Me.bToDown.Margin = New System.Windows.Forms.Padding(2)
        Me.bToDown.Name = "bToDown"
        Me.bToDown.Size = New System.Drawing.Size(50, 22)
        Me.bToDown.TabIndex = 77
        Me.bToDown.Text = "Down"
        Me.bToDown.UseVisualStyleBackColor = False
        '
        'bToBottom
        '
        Me.bToBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bToBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bToBottom.ForeColor = System.Drawing.SystemColors.Control
        Me.bToBottom.Location = New System.Drawing.Point(106, 300)
        Me.bToBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.bToBottom.Name = "bToBottom"
        Me.bToBottom.Size = New System.Drawing.Size(50, 22)
        Me.bToBottom.TabIndex = 78
        Me.bToBottom.Text = "Bottom"
        Me.bToBottom.UseVisualStyleBackColor = False
        '
        'bDrawing
        '
        Me.bDrawing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bDrawing.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDrawing.BackgroundImage = Global.vallavan.My.Resources.Resources.Apply35
        Me.bDrawing.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.bDrawing.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDrawing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDrawing.ForeColor = System.Drawing.Color.White
        Me.bDrawing.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bDrawing.Location = New System.Drawing.Point(106, 127)
        Me.bDrawing.Margin = New System.Windows.Forms.Padding(2)
        Me.bDrawing.Name = "bDrawing"
        Me.bDrawing.Size = New System.Drawing.Size(50, 53)
        Me.bDrawing.TabIndex = 80
        Me.bDrawing.Text = " Draw"
        Me.bDrawing.UseVisualStyleBackColor = False
        '
        'bLoadPlan
        '
        Me.bLoadPlan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bLoadPlan.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bLoadPlan.BackgroundImage = Global.vallavan.My.Resources.Resources.add2
        Me.bLoadPlan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.bLoadPlan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bLoadPlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bLoadPlan.ForeColor = System.Drawing.Color.Black
        Me.bLoadPlan.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bLoadPlan.Location = New System.Drawing.Point(2, 127)
        Me.bLoadPlan.Margin = New System.Windows.Forms.Padding(2)
        Me.bLoadPlan.Name = "bLoadPlan"
        Me.bLoadPlan.Size = New System.Drawing.Size(48, 53)
        Me.bLoadPlan.TabIndex = 79
        Me.bLoadPlan.Text = " Mặt bằng"
        Me.bLoadPlan.UseVisualStyleBackColor = False
        '
        'picDetail
        '
        Me.picDetail.BackColor = System.Drawing.Color.Black
        Me.picDetail.Location = New System.Drawing.Point(145, 210)
        Me.picDetail.Margin = New System.Windows.Forms.Padding(2)
        Me.picDetail.Name = "picDetail"
        Me.picDetail.Size = New System.Drawing.Size(100, 22)
        Me.picDetail.TabIndex = 9
        Me.picDetail.TabStop = False
        Me.picDetail.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 621)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 8, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(766, 22)
        Me.StatusStrip1.TabIndex = 72
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lbStatus
        '
        Me.lbStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lbStatus.ForeColor = System.Drawing.Color.Black
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(16, 17)
        Me.lbStatus.Text = "..."
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(8, 8)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(233, 17)
        Me.LinkLabel111.TabIndex = 96
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ cột ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'btn_In_AutoCAD
        '
        Me.btn_In_AutoCAD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn_In_AutoCAD.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_In_AutoCAD.BackgroundImage = Global.vallavan.My.Resources.Resources.Autocad35
        Me.btn_In_AutoCAD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn_In_AutoCAD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_In_AutoCAD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_In_AutoCAD.ForeColor = System.Drawing.Color.White
        Me.btn_In_AutoCAD.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_In_AutoCAD.Location = New System.Drawing.Point(54, 127)
        Me.btn_In_AutoCAD.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_In_AutoCAD.Name = "btn_In_AutoCAD"
        Me.btn_In_AutoCAD.Size = New System.Drawing.Size(48, 53)
        Me.btn_In_AutoCAD.TabIndex = 81
        Me.btn_In_AutoCAD.Text = "AutoCAD"
        Me.btn_In_AutoCAD.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(766, 643)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.picDetail)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Thiết kế cột | www.columndesign.example"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstColumn As System.Windows.Forms.ListBox
    Friend WithEvents picDetail As System.Windows.Forms.PictureBox
    Friend WithEvents bSaveAsProject As System.Windows.Forms.Button
    Friend WithEvents bSaveProject As System.Windows.Forms.Button
    Friend WithEvents bNewPlan As System.Windows.Forms.Button
    Friend WithEvents bOpenProject As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bEditStories As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bEditColumn As System.Windows.Forms.Button
    Friend WithEvents bDeleteColumn As System.Windows.Forms.Button
    Friend WithEvents bCopyColumn As System.Windows.Forms.Button
    Friend WithEvents bAddColumn As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lbStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents bToTop As System.Windows.Forms.Button
    Friend WithEvents bToUp As System.Windows.Forms.Button
    Friend WithEvents bToDown As System.Windows.Forms.Button
    Friend WithEvents bToBottom As System.Windows.Forms.Button
    Friend WithEvents bLoadPlan As System.Windows.Forms.Button
    Friend WithEvents bDrawing As System.Windows.Forms.Button
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents tpMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_In_AutoCAD As System.Windows.Forms.Button
End Class
End Namespace
