<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBeam_Full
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

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Puts a control (with its label, a text or a Label control) on row Row of a tab page.
    ''' </summary>
    Private Sub Field(ByVal Parent As Control, ByVal Caption As Object, ByVal Ctl As Control, ByVal Row As Integer)
        If TypeOf Caption Is Label Then
            CType(Caption, Label).SetBounds(8, 10 + Row * 27, 120, 20)
            Parent.Controls.Add(CType(Caption, Label))
        ElseIf Caption IsNot Nothing Then
            Parent.Controls.Add(New Label With {.Text = Caption, .Left = 8, .Top = 10 + Row * 27, .Width = 120})
        End If
        Ctl.SetBounds(If(Caption Is Nothing, 8, 135), 8 + Row * 27, If(Caption Is Nothing, 200, 150), 23)
        Parent.Controls.Add(Ctl)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tabSPAN = New System.Windows.Forms.TabPage()
        Me.txtSPAN_Quantity = New System.Windows.Forms.TextBox()
        Me.txtSPAN_L = New System.Windows.Forms.TextBox()
        Me.txtSPAN_B = New System.Windows.Forms.TextBox()
        Me.txtSPAN_H = New System.Windows.Forms.TextBox()
        Me.txtSPAN_Dx = New System.Windows.Forms.TextBox()
        Me.txtSPAN_Dy = New System.Windows.Forms.TextBox()
        Me.tabSLAB = New System.Windows.Forms.TabPage()
        Me.cboSLAB_Type = New System.Windows.Forms.ComboBox()
        Me.txtSLAB_Hf1 = New System.Windows.Forms.TextBox()
        Me.txtSLAB_Cf1 = New System.Windows.Forms.TextBox()
        Me.txtSLAB_Hf2 = New System.Windows.Forms.TextBox()
        Me.txtSLAB_Cf2 = New System.Windows.Forms.TextBox()
        Me.picSLAB_Type = New System.Windows.Forms.PictureBox()
        Me.tabSUP = New System.Windows.Forms.TabPage()
        Me.cboSUP_Type = New System.Windows.Forms.ComboBox()
        Me.txtSUP_Cx = New System.Windows.Forms.TextBox()
        Me.txtSUP_Dx = New System.Windows.Forms.TextBox()
        Me.txtSUP_H = New System.Windows.Forms.TextBox()
        Me.chkSUP_HasTypical = New System.Windows.Forms.CheckBox()
        Me.txtSUP_Stirrup_Num = New System.Windows.Forms.TextBox()
        Me.txtSUP_Axis_Label_Pre = New System.Windows.Forms.TextBox()
        Me.txtSUP_Axis_Label = New System.Windows.Forms.TextBox()
        Me.tabMBB = New System.Windows.Forms.TabPage()
        Me.cboMBB_Fi = New System.Windows.Forms.ComboBox()
        Me.cboMBB_SNode = New System.Windows.Forms.ComboBox()
        Me.cboMBB_ENode = New System.Windows.Forms.ComboBox()
        Me.cboMBB_Quantity = New System.Windows.Forms.ComboBox()
        Me.butMBB_Add = New System.Windows.Forms.Button()
        Me.lstMBB_Bar = New System.Windows.Forms.ListBox()
        Me.tabABB = New System.Windows.Forms.TabPage()
        Me.cboABB_Loc = New System.Windows.Forms.ComboBox()
        Me.cboABB_Fi = New System.Windows.Forms.ComboBox()
        Me.cboABB_SNode = New System.Windows.Forms.ComboBox()
        Me.cboABB_SType = New System.Windows.Forms.ComboBox()
        Me.cboABB_ENode = New System.Windows.Forms.ComboBox()
        Me.cboABB_EType = New System.Windows.Forms.ComboBox()
        Me.cboABB_Quantity = New System.Windows.Forms.ComboBox()
        Me.butABB_Add = New System.Windows.Forms.Button()
        Me.lstABB_Bar = New System.Windows.Forms.ListBox()
        Me.tabMTB = New System.Windows.Forms.TabPage()
        Me.cboMTB_Fi = New System.Windows.Forms.ComboBox()
        Me.cboMTB_SNode = New System.Windows.Forms.ComboBox()
        Me.cboMTB_ENode = New System.Windows.Forms.ComboBox()
        Me.cboMTB_Quantity = New System.Windows.Forms.ComboBox()
        Me.butMTB_Add = New System.Windows.Forms.Button()
        Me.lstMTB_Bar = New System.Windows.Forms.ListBox()
        Me.tabATB = New System.Windows.Forms.TabPage()
        Me.cboATB_Loc = New System.Windows.Forms.ComboBox()
        Me.cboATB_Fi = New System.Windows.Forms.ComboBox()
        Me.cboATB_SNode = New System.Windows.Forms.ComboBox()
        Me.cboATB_SType = New System.Windows.Forms.ComboBox()
        Me.cboATB_ENode = New System.Windows.Forms.ComboBox()
        Me.cboATB_EType = New System.Windows.Forms.ComboBox()
        Me.cboATB_Quantity = New System.Windows.Forms.ComboBox()
        Me.butATB_Add = New System.Windows.Forms.Button()
        Me.lstATB_Bar = New System.Windows.Forms.ListBox()
        Me.tabSTI = New System.Windows.Forms.TabPage()
        Me.cboSTI_Fi = New System.Windows.Forms.ComboBox()
        Me.cboSTI_Distr_Type = New System.Windows.Forms.ComboBox()
        Me.txtSTI_A1 = New System.Windows.Forms.TextBox()
        Me.txtSTI_A2 = New System.Windows.Forms.TextBox()
        Me.cboSTI_Type = New System.Windows.Forms.ComboBox()
        Me.tabSUB = New System.Windows.Forms.TabPage()
        Me.chkSUB_Type_Beam = New System.Windows.Forms.RadioButton()
        Me.chkSUB_Type_Pilar = New System.Windows.Forms.RadioButton()
        Me.txtSUB_X = New System.Windows.Forms.TextBox()
        Me.txtSUB_Cx = New System.Windows.Forms.TextBox()
        Me.txtSUB_Dx = New System.Windows.Forms.TextBox()
        Me.txtSUB_H = New System.Windows.Forms.TextBox()
        Me.lblSUB_H = New System.Windows.Forms.Label()
        Me.chkSUB_HasTypical = New System.Windows.Forms.CheckBox()
        Me.grpSUB_Gia_cuong = New System.Windows.Forms.GroupBox()
        Me.chkSUB_Type_Stirrup = New System.Windows.Forms.RadioButton()
        Me.chkSUB_Type_Hungbar = New System.Windows.Forms.RadioButton()
        Me.lblSUB_BarNum = New System.Windows.Forms.Label()
        Me.txtSUB_Bar_Num = New System.Windows.Forms.TextBox()
        Me.lblSUB_BarFi = New System.Windows.Forms.Label()
        Me.cboSUB_Bar_Fi = New System.Windows.Forms.ComboBox()
        Me.lstSUB = New System.Windows.Forms.ListBox()
        Me.tabGEI = New System.Windows.Forms.TabPage()
        Me.txtGEI_Name = New System.Windows.Forms.TextBox()
        Me.txtGEI_Quantity = New System.Windows.Forms.TextBox()
        Me.picModel = New System.Windows.Forms.PictureBox()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.picModel.Dock = DockStyle.Top
        Me.picModel.Height = 220
        Me.picModel.BackColor = System.Drawing.Color.White
        Me.tabMain.SetBounds(0, 225, 1000, 330)
        Me.tabMain.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.tabSPAN.Text = "Nhịp"
        Me.tabMain.TabPages.Add(Me.tabSPAN)
        Field(Me.tabSPAN, "Số nhịp", Me.txtSPAN_Quantity, 0)
        Field(Me.tabSPAN, "Chiều dài L", Me.txtSPAN_L, 1)
        Field(Me.tabSPAN, "Bề rộng B", Me.txtSPAN_B, 2)
        Field(Me.tabSPAN, "Chiều cao H", Me.txtSPAN_H, 3)
        Field(Me.tabSPAN, "Dx", Me.txtSPAN_Dx, 4)
        Field(Me.tabSPAN, "Dy", Me.txtSPAN_Dy, 5)
        Me.tabSLAB.Text = "Sàn"
        Me.tabMain.TabPages.Add(Me.tabSLAB)
        Field(Me.tabSLAB, "Kiểu sàn", Me.cboSLAB_Type, 0)
        Me.cboSLAB_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSLAB_Type.Items.AddRange(New Object() {"Hai bên", "Bên trái", "Bên phải", "Không có"})
        Field(Me.tabSLAB, "Hf trái", Me.txtSLAB_Hf1, 1)
        Field(Me.tabSLAB, "Cf trái", Me.txtSLAB_Cf1, 2)
        Field(Me.tabSLAB, "Hf phải", Me.txtSLAB_Hf2, 3)
        Field(Me.tabSLAB, "Cf phải", Me.txtSLAB_Cf2, 4)
        Me.picSLAB_Type.SetBounds(360, 8, 200, 120)
        Me.tabSLAB.Controls.Add(Me.picSLAB_Type)
        Me.tabSUP.Text = "Gối"
        Me.tabMain.TabPages.Add(Me.tabSUP)
        Field(Me.tabSUP, "Kiểu gối", Me.cboSUP_Type, 0)
        Me.cboSUP_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSUP_Type.Items.AddRange(New Object() {SYS_TEXT_SUPPORT_TYPE_01_COLUMN, SYS_TEXT_SUPPORT_TYPE_02_WALL, SYS_TEXT_SUPPORT_TYPE_03_WALL2, SYS_TEXT_SUPPORT_TYPE_04_BEAM, SYS_TEXT_SUPPORT_TYPE_05_CONSOLE, SYS_TEXT_SUPPORT_TYPE_06_FREE, SYS_TEXT_SUPPORT_TYPE_07_COLUMN_TOP})
        Field(Me.tabSUP, "Cx", Me.txtSUP_Cx, 1)
        Field(Me.tabSUP, "Dx", Me.txtSUP_Dx, 2)
        Field(Me.tabSUP, "H", Me.txtSUP_H, 3)
        Me.chkSUP_HasTypical.Text = "Có đai gối"
        Field(Me.tabSUP, Nothing, Me.chkSUP_HasTypical, 4)
        Field(Me.tabSUP, "Số đai", Me.txtSUP_Stirrup_Num, 5)
        Field(Me.tabSUP, "Tiền tố trục", Me.txtSUP_Axis_Label_Pre, 6)
        Field(Me.tabSUP, "Tên trục", Me.txtSUP_Axis_Label, 7)
        Me.tabMBB.Text = "Thép chính dưới"
        Me.tabMain.TabPages.Add(Me.tabMBB)
        Field(Me.tabMBB, "Đường kính", Me.cboMBB_Fi, 0)
        Me.cboMBB_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMBB_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Field(Me.tabMBB, "Gối đầu", Me.cboMBB_SNode, 1)
        Me.cboMBB_SNode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabMBB, "Gối cuối", Me.cboMBB_ENode, 2)
        Me.cboMBB_ENode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabMBB, "Số lượng", Me.cboMBB_Quantity, 3)
        Me.cboMBB_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.butMBB_Add.Text = "Thêm"
        Field(Me.tabMBB, Nothing, Me.butMBB_Add, 4)
        Me.lstMBB_Bar.SetBounds(360, 8, 300, 200)
        Me.tabMBB.Controls.Add(Me.lstMBB_Bar)
        Me.tabABB.Text = "Thép phụ dưới"
        Me.tabMain.TabPages.Add(Me.tabABB)
        Field(Me.tabABB, "Lớp", Me.cboABB_Loc, 0)
        Me.cboABB_Loc.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboABB_Loc.Items.AddRange(New Object() {1, 2})
        Field(Me.tabABB, "Đường kính", Me.cboABB_Fi, 1)
        Me.cboABB_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboABB_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Field(Me.tabABB, "Gối đầu", Me.cboABB_SNode, 2)
        Me.cboABB_SNode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabABB, "Kiểu đầu", Me.cboABB_SType, 3)
        Me.cboABB_SType.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabABB, "Gối cuối", Me.cboABB_ENode, 4)
        Me.cboABB_ENode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabABB, "Kiểu cuối", Me.cboABB_EType, 5)
        Me.cboABB_EType.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabABB, "Số lượng", Me.cboABB_Quantity, 6)
        Me.cboABB_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.butABB_Add.Text = "Thêm"
        Field(Me.tabABB, Nothing, Me.butABB_Add, 7)
        Me.lstABB_Bar.SetBounds(360, 8, 300, 200)
        Me.tabABB.Controls.Add(Me.lstABB_Bar)
        Me.tabMTB.Text = "Thép chính trên"
        Me.tabMain.TabPages.Add(Me.tabMTB)
        Field(Me.tabMTB, "Đường kính", Me.cboMTB_Fi, 0)
        Me.cboMTB_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMTB_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Field(Me.tabMTB, "Gối đầu", Me.cboMTB_SNode, 1)
        Me.cboMTB_SNode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabMTB, "Gối cuối", Me.cboMTB_ENode, 2)
        Me.cboMTB_ENode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabMTB, "Số lượng", Me.cboMTB_Quantity, 3)
        Me.cboMTB_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.butMTB_Add.Text = "Thêm"
        Field(Me.tabMTB, Nothing, Me.butMTB_Add, 4)
        Me.lstMTB_Bar.SetBounds(360, 8, 300, 200)
        Me.tabMTB.Controls.Add(Me.lstMTB_Bar)
        Me.tabATB.Text = "Thép phụ trên"
        Me.tabMain.TabPages.Add(Me.tabATB)
        Field(Me.tabATB, "Lớp", Me.cboATB_Loc, 0)
        Me.cboATB_Loc.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATB_Loc.Items.AddRange(New Object() {1, 2})
        Field(Me.tabATB, "Đường kính", Me.cboATB_Fi, 1)
        Me.cboATB_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATB_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Field(Me.tabATB, "Gối đầu", Me.cboATB_SNode, 2)
        Me.cboATB_SNode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabATB, "Kiểu đầu", Me.cboATB_SType, 3)
        Me.cboATB_SType.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabATB, "Gối cuối", Me.cboATB_ENode, 4)
        Me.cboATB_ENode.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabATB, "Kiểu cuối", Me.cboATB_EType, 5)
        Me.cboATB_EType.DropDownStyle = ComboBoxStyle.DropDownList
        Field(Me.tabATB, "Số lượng", Me.cboATB_Quantity, 6)
        Me.cboATB_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.butATB_Add.Text = "Thêm"
        Field(Me.tabATB, Nothing, Me.butATB_Add, 7)
        Me.lstATB_Bar.SetBounds(360, 8, 300, 200)
        Me.tabATB.Controls.Add(Me.lstATB_Bar)
        Me.tabSTI.Text = "Đai"
        Me.tabMain.TabPages.Add(Me.tabSTI)
        Field(Me.tabSTI, "Đường kính", Me.cboSTI_Fi, 0)
        Me.cboSTI_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSTI_Fi.Items.AddRange(New Object() {6, 8, 10, 12})
        Field(Me.tabSTI, "Phân bố", Me.cboSTI_Distr_Type, 1)
        Me.cboSTI_Distr_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSTI_Distr_Type.Items.AddRange(New Object() {SYS_TEXT_STIRRUP_PHANBO_01_DEU, SYS_TEXT_STIRRUP_PHANBO_02_14})
        Field(Me.tabSTI, "a1", Me.txtSTI_A1, 2)
        Field(Me.tabSTI, "a2", Me.txtSTI_A2, 3)
        Field(Me.tabSTI, "Kiểu đai", Me.cboSTI_Type, 4)
        Me.cboSTI_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.tabSUB.Text = "Điểm phụ"
        Me.tabMain.TabPages.Add(Me.tabSUB)
        Me.chkSUB_Type_Beam.Text = "Dầm phụ"
        Field(Me.tabSUB, Nothing, Me.chkSUB_Type_Beam, 0)
        Me.chkSUB_Type_Pilar.Text = "Trụ"
        Field(Me.tabSUB, Nothing, Me.chkSUB_Type_Pilar, 1)
        Field(Me.tabSUB, "X", Me.txtSUB_X, 2)
        Field(Me.tabSUB, "Cx", Me.txtSUB_Cx, 3)
        Field(Me.tabSUB, "Dx", Me.txtSUB_Dx, 4)
        Me.lblSUB_H.Text = "H"
        Field(Me.tabSUB, Me.lblSUB_H, Me.txtSUB_H, 5)
        Me.chkSUB_HasTypical.Text = "Có gia cường"
        Field(Me.tabSUB, Nothing, Me.chkSUB_HasTypical, 6)
        Me.grpSUB_Gia_cuong.Text = "Gia cường"
        Me.grpSUB_Gia_cuong.SetBounds(680, 8, 300, 150)
        Me.tabSUB.Controls.Add(Me.grpSUB_Gia_cuong)
        Me.chkSUB_Type_Stirrup.Text = "Đai"
        Field(Me.grpSUB_Gia_cuong, Nothing, Me.chkSUB_Type_Stirrup, 0)
        Me.chkSUB_Type_Hungbar.Text = "Cốt treo"
        Field(Me.grpSUB_Gia_cuong, Nothing, Me.chkSUB_Type_Hungbar, 1)
        Me.lblSUB_BarNum.Text = "Số lượng"
        Field(Me.grpSUB_Gia_cuong, Me.lblSUB_BarNum, Me.txtSUB_Bar_Num, 2)
        Me.lblSUB_BarFi.Text = "Đường kính"
        Field(Me.grpSUB_Gia_cuong, Me.lblSUB_BarFi, Me.cboSUB_Bar_Fi, 3)
        Me.cboSUB_Bar_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSUB_Bar_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.lstSUB.SetBounds(360, 8, 300, 200)
        Me.tabSUB.Controls.Add(Me.lstSUB)
        Me.tabGEI.Text = "Thông tin chung"
        Me.tabMain.TabPages.Add(Me.tabGEI)
        Field(Me.tabGEI, "Tên dầm", Me.txtGEI_Name, 0)
        Field(Me.tabGEI, "Số lượng", Me.txtGEI_Quantity, 1)
        Me.butOK.Text = "Lưu"
        Me.butOK.SetBounds(800, 560, 90, 28)
        Me.butOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.butCancel.Text = "Thoát"
        Me.butCancel.SetBounds(900, 560, 90, 28)
        Me.butCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.ClientSize = New System.Drawing.Size(1000, 595)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.picModel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.Name = "frmBeam_Full"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Dầm nhiều nhịp"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents tabSPAN As System.Windows.Forms.TabPage
    Friend WithEvents txtSPAN_Quantity As System.Windows.Forms.TextBox
    Friend WithEvents txtSPAN_L As System.Windows.Forms.TextBox
    Friend WithEvents txtSPAN_B As System.Windows.Forms.TextBox
    Friend WithEvents txtSPAN_H As System.Windows.Forms.TextBox
    Friend WithEvents txtSPAN_Dx As System.Windows.Forms.TextBox
    Friend WithEvents txtSPAN_Dy As System.Windows.Forms.TextBox
    Friend WithEvents tabSLAB As System.Windows.Forms.TabPage
    Friend WithEvents cboSLAB_Type As System.Windows.Forms.ComboBox
    Friend WithEvents txtSLAB_Hf1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSLAB_Cf1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSLAB_Hf2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSLAB_Cf2 As System.Windows.Forms.TextBox
    Friend WithEvents picSLAB_Type As System.Windows.Forms.PictureBox
    Friend WithEvents tabSUP As System.Windows.Forms.TabPage
    Friend WithEvents cboSUP_Type As System.Windows.Forms.ComboBox
    Friend WithEvents txtSUP_Cx As System.Windows.Forms.TextBox
    Friend WithEvents txtSUP_Dx As System.Windows.Forms.TextBox
    Friend WithEvents txtSUP_H As System.Windows.Forms.TextBox
    Friend WithEvents chkSUP_HasTypical As System.Windows.Forms.CheckBox
    Friend WithEvents txtSUP_Stirrup_Num As System.Windows.Forms.TextBox
    Friend WithEvents txtSUP_Axis_Label_Pre As System.Windows.Forms.TextBox
    Friend WithEvents txtSUP_Axis_Label As System.Windows.Forms.TextBox
    Friend WithEvents tabMBB As System.Windows.Forms.TabPage
    Friend WithEvents cboMBB_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboMBB_SNode As System.Windows.Forms.ComboBox
    Friend WithEvents cboMBB_ENode As System.Windows.Forms.ComboBox
    Friend WithEvents cboMBB_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents butMBB_Add As System.Windows.Forms.Button
    Friend WithEvents lstMBB_Bar As System.Windows.Forms.ListBox
    Friend WithEvents tabABB As System.Windows.Forms.TabPage
    Friend WithEvents cboABB_Loc As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_SNode As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_SType As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_ENode As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_EType As System.Windows.Forms.ComboBox
    Friend WithEvents cboABB_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents butABB_Add As System.Windows.Forms.Button
    Friend WithEvents lstABB_Bar As System.Windows.Forms.ListBox
    Friend WithEvents tabMTB As System.Windows.Forms.TabPage
    Friend WithEvents cboMTB_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboMTB_SNode As System.Windows.Forms.ComboBox
    Friend WithEvents cboMTB_ENode As System.Windows.Forms.ComboBox
    Friend WithEvents cboMTB_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents butMTB_Add As System.Windows.Forms.Button
    Friend WithEvents lstMTB_Bar As System.Windows.Forms.ListBox
    Friend WithEvents tabATB As System.Windows.Forms.TabPage
    Friend WithEvents cboATB_Loc As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_SNode As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_SType As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_ENode As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_EType As System.Windows.Forms.ComboBox
    Friend WithEvents cboATB_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents butATB_Add As System.Windows.Forms.Button
    Friend WithEvents lstATB_Bar As System.Windows.Forms.ListBox
    Friend WithEvents tabSTI As System.Windows.Forms.TabPage
    Friend WithEvents cboSTI_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboSTI_Distr_Type As System.Windows.Forms.ComboBox
    Friend WithEvents txtSTI_A1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSTI_A2 As System.Windows.Forms.TextBox
    Friend WithEvents cboSTI_Type As System.Windows.Forms.ComboBox
    Friend WithEvents tabSUB As System.Windows.Forms.TabPage
    Friend WithEvents chkSUB_Type_Beam As System.Windows.Forms.RadioButton
    Friend WithEvents chkSUB_Type_Pilar As System.Windows.Forms.RadioButton
    Friend WithEvents txtSUB_X As System.Windows.Forms.TextBox
    Friend WithEvents txtSUB_Cx As System.Windows.Forms.TextBox
    Friend WithEvents txtSUB_Dx As System.Windows.Forms.TextBox
    Friend WithEvents txtSUB_H As System.Windows.Forms.TextBox
    Friend WithEvents lblSUB_H As System.Windows.Forms.Label
    Friend WithEvents chkSUB_HasTypical As System.Windows.Forms.CheckBox
    Friend WithEvents grpSUB_Gia_cuong As System.Windows.Forms.GroupBox
    Friend WithEvents chkSUB_Type_Stirrup As System.Windows.Forms.RadioButton
    Friend WithEvents chkSUB_Type_Hungbar As System.Windows.Forms.RadioButton
    Friend WithEvents lblSUB_BarNum As System.Windows.Forms.Label
    Friend WithEvents txtSUB_Bar_Num As System.Windows.Forms.TextBox
    Friend WithEvents lblSUB_BarFi As System.Windows.Forms.Label
    Friend WithEvents cboSUB_Bar_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents lstSUB As System.Windows.Forms.ListBox
    Friend WithEvents tabGEI As System.Windows.Forms.TabPage
    Friend WithEvents txtGEI_Name As System.Windows.Forms.TextBox
    Friend WithEvents txtGEI_Quantity As System.Windows.Forms.TextBox
    Friend WithEvents picModel As System.Windows.Forms.PictureBox
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
