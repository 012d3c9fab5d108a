' Declares the controls of a Windows Forms form, marked as designer-generated, each as a
' WithEvents field so methods can attach to its events through Handles clauses. It also declares a
' few plain fields for drawing, mouse position, size, a file path and a version list, shared by
' the whole form instance.
Imports System.Xml.Serialization
Imports System.Management
Imports MySql.Data.MySqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared here but not assigned, so it holds Nothing until some code sets it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' With WithEvents, assigning a new control to one of these fields detaches the Handles-bound
    ''' methods from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents rdo_Dung_Tam As RadioButton
    Friend WithEvents rdo_Lech_X_Y As RadioButton
    Friend WithEvents rdo_Lech_Y As RadioButton
    Friend WithEvents rdo_Lech_X As RadioButton
    Friend WithEvents Label28 As Label
    Friend WithEvents txt_Xcot1 As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents txt_Ycot1 As TextBox
    Friend WithEvents btn_mac_dinh_md As Button
    Friend WithEvents btn_DongY As Button
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents Label64 As Label
    Friend WithEvents Label61 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents txt_Y11 As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txt_X11 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Tab_tien_luong As TabPage
    Friend WithEvents Button1 As Button
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents cob_lop_duoi_x As CheckBox
    Friend WithEvents Laykichthuoc As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents txtVersionName As TextBox
    Friend WithEvents lvVersion As ListView
    Friend WithEvents ColumnHeader14 As ColumnHeader
    Friend WithEvents bt_delete_file As Button
    Friend WithEvents btn_ve_nhieu_mong As Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Not assigned here, so it is Nothing until a Graphics object is stored in it.
    ''' </summary>
    Dim g As Graphics
    Dim maxsl As Integer
    ''' <summary>
    ''' Point is a structure, so this starts at (0, 0) rather than Nothing.
    ''' </summary>
    Dim lastMousePosition As Point
    Public SYS_File_Project2 As String
    ''' <summary>
    ''' Size is also a structure and holds 0 by 0 until a value is stored.
    ''' </summary>
    Dim initialSize As Size

    ''' <summary>
    ''' Public and not created with New, so it is Nothing until some code assigns a list, and adding
    ''' to it before that fails.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)
End Class
