' Windows Forms window whose designer-declared controls are two tab pages, several buttons, a
' total-value text box, a picture box and a grid with six text-box column fields; the constructor
' builds them through InitializeComponent, and Dispose releases the components container before
' the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class main_coc_khoan_nhoi
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btn_Ex_Espro As Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn
    Friend WithEvents Button1 As Button
    Friend WithEvents picDetail As PictureBox
#End Region

    ''' <summary>
    ''' Class-level Dim makes these private Decimal fields; both start at 10 and nothing shown here
    ''' reads or changes them.
    ''' </summary>
    Dim Gioi_Han_X_1 As Decimal = 10
    Dim Gioi_Han_Y_1 As Decimal = 10

    ''' <summary>
    ''' Code that touches the controls declared above belongs after the InitializeComponent call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserForm overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose runs even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), and the
            ' Nothing check skips forms that never created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
