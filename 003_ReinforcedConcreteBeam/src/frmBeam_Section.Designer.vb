<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBeam_Section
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.txtEL = New System.Windows.Forms.TextBox()
        Me.txtAxisLabel = New System.Windows.Forms.TextBox()
        Me.cboSectionNum = New System.Windows.Forms.ComboBox()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.txtDx = New System.Windows.Forms.TextBox()
        Me.txtHF1 = New System.Windows.Forms.TextBox()
        Me.txtCF1 = New System.Windows.Forms.TextBox()
        Me.txtHF2 = New System.Windows.Forms.TextBox()
        Me.txtCF2 = New System.Windows.Forms.TextBox()
        Me.cboMainTopFi = New System.Windows.Forms.ComboBox()
        Me.cboMainTopQuantity = New System.Windows.Forms.ComboBox()
        Me.cboMainBottomFi = New System.Windows.Forms.ComboBox()
        Me.cboMainBottomQuantity = New System.Windows.Forms.ComboBox()
        Me.chkATM = New System.Windows.Forms.CheckBox()
        Me.cboATM_Fi = New System.Windows.Forms.ComboBox()
        Me.cboATM_Quantity = New System.Windows.Forms.ComboBox()
        Me.chkATK = New System.Windows.Forms.CheckBox()
        Me.cboATK_Fi = New System.Windows.Forms.ComboBox()
        Me.cboATK_Quantity = New System.Windows.Forms.ComboBox()
        Me.chkABK = New System.Windows.Forms.CheckBox()
        Me.cboABK_Fi = New System.Windows.Forms.ComboBox()
        Me.cboABK_Quantity = New System.Windows.Forms.ComboBox()
        Me.cboSTI_Fi = New System.Windows.Forms.ComboBox()
        Me.txtSTI_A1 = New System.Windows.Forms.TextBox()
        Me.txtSTI_A2 = New System.Windows.Forms.TextBox()
        Me.cboSTI_Type = New System.Windows.Forms.ComboBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Controls.Add(New Label With {.Text = "Tên dầm", .Left = 8, .Top = 10, .Width = 120})
        Me.txtName.SetBounds(138, 8, 150, 23)
        Me.txtName.Text = ""
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(New Label With {.Text = "Số lượng", .Left = 8, .Top = 37, .Width = 120})
        Me.txtQuantity.SetBounds(138, 35, 150, 23)
        Me.txtQuantity.Text = "1"
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(New Label With {.Text = "Cao độ", .Left = 8, .Top = 64, .Width = 120})
        Me.txtEL.SetBounds(138, 62, 150, 23)
        Me.txtEL.Text = "0"
        Me.Controls.Add(Me.txtEL)
        Me.Controls.Add(New Label With {.Text = "Trục", .Left = 8, .Top = 91, .Width = 120})
        Me.txtAxisLabel.SetBounds(138, 89, 150, 23)
        Me.txtAxisLabel.Text = ""
        Me.Controls.Add(Me.txtAxisLabel)
        Me.Controls.Add(New Label With {.Text = "Số mặt cắt", .Left = 8, .Top = 118, .Width = 120})
        Me.cboSectionNum.SetBounds(138, 116, 150, 23)
        Me.cboSectionNum.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSectionNum.Items.AddRange(New Object() {1, 2, 3})
        Me.Controls.Add(Me.cboSectionNum)
        Me.Controls.Add(New Label With {.Text = "Chiều dài L", .Left = 8, .Top = 145, .Width = 120})
        Me.txtL.SetBounds(138, 143, 150, 23)
        Me.txtL.Text = "3900"
        Me.Controls.Add(Me.txtL)
        Me.Controls.Add(New Label With {.Text = "Bề rộng B", .Left = 8, .Top = 172, .Width = 120})
        Me.txtB.SetBounds(138, 170, 150, 23)
        Me.txtB.Text = "220"
        Me.Controls.Add(Me.txtB)
        Me.Controls.Add(New Label With {.Text = "Chiều cao H", .Left = 8, .Top = 199, .Width = 120})
        Me.txtH.SetBounds(138, 197, 150, 23)
        Me.txtH.Text = "400"
        Me.Controls.Add(Me.txtH)
        Me.Controls.Add(New Label With {.Text = "Dx", .Left = 8, .Top = 226, .Width = 120})
        Me.txtDx.SetBounds(138, 224, 150, 23)
        Me.txtDx.Text = "110"
        Me.Controls.Add(Me.txtDx)
        Me.Controls.Add(New Label With {.Text = "Hf trái", .Left = 8, .Top = 253, .Width = 120})
        Me.txtHF1.SetBounds(138, 251, 150, 23)
        Me.txtHF1.Text = "100"
        Me.Controls.Add(Me.txtHF1)
        Me.Controls.Add(New Label With {.Text = "Cf trái", .Left = 8, .Top = 280, .Width = 120})
        Me.txtCF1.SetBounds(138, 278, 150, 23)
        Me.txtCF1.Text = "0"
        Me.Controls.Add(Me.txtCF1)
        Me.Controls.Add(New Label With {.Text = "Hf phải", .Left = 8, .Top = 307, .Width = 120})
        Me.txtHF2.SetBounds(138, 305, 150, 23)
        Me.txtHF2.Text = "100"
        Me.Controls.Add(Me.txtHF2)
        Me.Controls.Add(New Label With {.Text = "Cf phải", .Left = 8, .Top = 334, .Width = 120})
        Me.txtCF2.SetBounds(138, 332, 150, 23)
        Me.txtCF2.Text = "0"
        Me.Controls.Add(Me.txtCF2)
        Me.Controls.Add(New Label With {.Text = "Thép trên Ø", .Left = 338, .Top = 10, .Width = 120})
        Me.cboMainTopFi.SetBounds(468, 8, 150, 23)
        Me.cboMainTopFi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMainTopFi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.Controls.Add(Me.cboMainTopFi)
        Me.Controls.Add(New Label With {.Text = "Số thanh trên", .Left = 338, .Top = 37, .Width = 120})
        Me.cboMainTopQuantity.SetBounds(468, 35, 150, 23)
        Me.cboMainTopQuantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMainTopQuantity.Items.AddRange(New Object() {2, 3, 4, 5, 6, 7, 8, 9, 10})
        Me.Controls.Add(Me.cboMainTopQuantity)
        Me.Controls.Add(New Label With {.Text = "Thép dưới Ø", .Left = 338, .Top = 64, .Width = 120})
        Me.cboMainBottomFi.SetBounds(468, 62, 150, 23)
        Me.cboMainBottomFi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMainBottomFi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.Controls.Add(Me.cboMainBottomFi)
        Me.Controls.Add(New Label With {.Text = "Số thanh dưới", .Left = 338, .Top = 91, .Width = 120})
        Me.cboMainBottomQuantity.SetBounds(468, 89, 150, 23)
        Me.cboMainBottomQuantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboMainBottomQuantity.Items.AddRange(New Object() {2, 3, 4, 5, 6, 7, 8, 9, 10})
        Me.Controls.Add(Me.cboMainBottomQuantity)
        Me.chkATM.Text = "Thép phụ trên giữa"
        Me.chkATM.SetBounds(338, 116, 200, 23)
        Me.Controls.Add(Me.chkATM)
        Me.Controls.Add(New Label With {.Text = "Ø", .Left = 338, .Top = 145, .Width = 120})
        Me.cboATM_Fi.SetBounds(468, 143, 150, 23)
        Me.cboATM_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATM_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.Controls.Add(Me.cboATM_Fi)
        Me.Controls.Add(New Label With {.Text = "Số thanh", .Left = 338, .Top = 172, .Width = 120})
        Me.cboATM_Quantity.SetBounds(468, 170, 150, 23)
        Me.cboATM_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATM_Quantity.Items.AddRange(New Object() {1, 2, 3, 4, 5})
        Me.Controls.Add(Me.cboATM_Quantity)
        Me.chkATK.Text = "Thép phụ trên gối"
        Me.chkATK.SetBounds(338, 197, 200, 23)
        Me.Controls.Add(Me.chkATK)
        Me.Controls.Add(New Label With {.Text = "Ø", .Left = 338, .Top = 226, .Width = 120})
        Me.cboATK_Fi.SetBounds(468, 224, 150, 23)
        Me.cboATK_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATK_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.Controls.Add(Me.cboATK_Fi)
        Me.Controls.Add(New Label With {.Text = "Số thanh", .Left = 338, .Top = 253, .Width = 120})
        Me.cboATK_Quantity.SetBounds(468, 251, 150, 23)
        Me.cboATK_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboATK_Quantity.Items.AddRange(New Object() {1, 2, 3, 4, 5})
        Me.Controls.Add(Me.cboATK_Quantity)
        Me.chkABK.Text = "Thép phụ dưới"
        Me.chkABK.SetBounds(338, 278, 200, 23)
        Me.Controls.Add(Me.chkABK)
        Me.Controls.Add(New Label With {.Text = "Ø", .Left = 338, .Top = 307, .Width = 120})
        Me.cboABK_Fi.SetBounds(468, 305, 150, 23)
        Me.cboABK_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboABK_Fi.Items.AddRange(New Object() {10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Me.Controls.Add(Me.cboABK_Fi)
        Me.Controls.Add(New Label With {.Text = "Số thanh", .Left = 338, .Top = 334, .Width = 120})
        Me.cboABK_Quantity.SetBounds(468, 332, 150, 23)
        Me.cboABK_Quantity.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboABK_Quantity.Items.AddRange(New Object() {1, 2, 3, 4, 5})
        Me.Controls.Add(Me.cboABK_Quantity)
        Me.Controls.Add(New Label With {.Text = "Đai Ø", .Left = 338, .Top = 361, .Width = 120})
        Me.cboSTI_Fi.SetBounds(468, 359, 150, 23)
        Me.cboSTI_Fi.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSTI_Fi.Items.AddRange(New Object() {6, 8, 10, 12})
        Me.Controls.Add(Me.cboSTI_Fi)
        Me.Controls.Add(New Label With {.Text = "a1", .Left = 338, .Top = 388, .Width = 120})
        Me.txtSTI_A1.SetBounds(468, 386, 150, 23)
        Me.txtSTI_A1.Text = "100"
        Me.Controls.Add(Me.txtSTI_A1)
        Me.Controls.Add(New Label With {.Text = "a2", .Left = 338, .Top = 415, .Width = 120})
        Me.txtSTI_A2.SetBounds(468, 413, 150, 23)
        Me.txtSTI_A2.Text = "200"
        Me.Controls.Add(Me.txtSTI_A2)
        Me.Controls.Add(New Label With {.Text = "Kiểu đai", .Left = 338, .Top = 442, .Width = 120})
        Me.cboSTI_Type.SetBounds(468, 440, 150, 23)
        Me.cboSTI_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSTI_Type.Items.AddRange(New Object() {SYS_TEXT_STIRRUP_TYPE_01_DAI_KEP, SYS_TEXT_STIRRUP_TYPE_02_DAI_LONG_KIN, SYS_TEXT_STIRRUP_TYPE_03_DAI_LONG_CHU_U, SYS_TEXT_STIRRUP_TYPE_04_DAI_MOC, SYS_TEXT_STIRRUP_TYPE_05_DAI_DON})
        Me.Controls.Add(Me.cboSTI_Type)
        Me.butOK.Text = "Lưu"
        Me.butOK.SetBounds(460, 480, 90, 28)
        Me.butCancel.Text = "Thoát"
        Me.butCancel.SetBounds(560, 480, 90, 28)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.ClientSize = New System.Drawing.Size(660, 520)
        Me.Name = "frmBeam_Section"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Dầm theo mặt cắt"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtEL As System.Windows.Forms.TextBox
    Friend WithEvents txtAxisLabel As System.Windows.Forms.TextBox
    Friend WithEvents cboSectionNum As System.Windows.Forms.ComboBox
    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents txtDx As System.Windows.Forms.TextBox
    Friend WithEvents txtHF1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCF1 As System.Windows.Forms.TextBox
    Friend WithEvents txtHF2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCF2 As System.Windows.Forms.TextBox
    Friend WithEvents cboMainTopFi As System.Windows.Forms.ComboBox
    Friend WithEvents cboMainTopQuantity As System.Windows.Forms.ComboBox
    Friend WithEvents cboMainBottomFi As System.Windows.Forms.ComboBox
    Friend WithEvents cboMainBottomQuantity As System.Windows.Forms.ComboBox
    Friend WithEvents chkATM As System.Windows.Forms.CheckBox
    Friend WithEvents cboATM_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboATM_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents chkATK As System.Windows.Forms.CheckBox
    Friend WithEvents cboATK_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboATK_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents chkABK As System.Windows.Forms.CheckBox
    Friend WithEvents cboABK_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents cboABK_Quantity As System.Windows.Forms.ComboBox
    Friend WithEvents cboSTI_Fi As System.Windows.Forms.ComboBox
    Friend WithEvents txtSTI_A1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSTI_A2 As System.Windows.Forms.TextBox
    Friend WithEvents cboSTI_Type As System.Windows.Forms.ComboBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
