' Declares the fields of a Windows Forms form: a tab control with two pages, a grid with twelve
' text columns, a tool strip of labels and separators, a list box, and several buttons, text
' boxes, labels and a check box. Each control field is declared WithEvents, so methods with
' Handles clauses can bind to it by name. Three more fields hold state the class shares: a mouse
' position, a public project file path string, and a reference of type mdl_them_sua_xoa_MOD.mod1.
' None of the fields is assigned here, so each starts as Nothing, or as the empty Point.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as the IContainer interface, so any container implementation can be stored here; it is
    ''' Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' With WithEvents, Handles clauses that name these fields hook up when the field is assigned,
    ''' and reassigning a field moves those handlers to the new control. Friend lets other code in
    ''' the same assembly reach each control directly.
    ''' </summary>
    Friend WithEvents Label22 As Global.System.Windows.Forms.Label
    Friend WithEvents txt_sl_mong As Global.System.Windows.Forms.TextBox
    Friend WithEvents Label25 As Global.System.Windows.Forms.Label
    Friend WithEvents TabControl1 As Global.System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As Global.System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As Global.System.Windows.Forms.TabPage
    Friend WithEvents thep_duoi_x As Global.System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Global.System.Windows.Forms.Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As Global.System.Windows.Forms.TextBox
    Friend WithEvents btn_Ex_Espro As Global.System.Windows.Forms.Button
    Friend WithEvents btn_copy_excel As Global.System.Windows.Forms.Button
    Friend WithEvents btn_IP_Khoi_luong As Global.System.Windows.Forms.Button
    Friend WithEvents btn_xuat_excel As Global.System.Windows.Forms.Button
    ''' <summary>
    ''' The items on this strip are ToolStripLabel objects rather than buttons, but labels still
    ''' raise Click, so each one can act as a command.
    ''' </summary>
    Friend WithEvents ToolStrip1 As Global.System.Windows.Forms.ToolStrip
    Friend WithEvents ts_Open As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Save As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_zalo As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_facebook As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_youtube As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_web As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_sl_excel As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_cad As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_link_video As Global.System.Windows.Forms.ToolStripLabel
    Friend WithEvents lib_list As Global.System.Windows.Forms.ListBox
    Friend WithEvents bt_delete_All_file As Global.System.Windows.Forms.Button
    Friend WithEvents btn_edit_file As Global.System.Windows.Forms.Button
    Friend WithEvents btn_xoa As Global.System.Windows.Forms.Button
    Friend WithEvents Label26 As Global.System.Windows.Forms.Label
    Friend WithEvents txtName_md As Global.System.Windows.Forms.TextBox
    Friend WithEvents btn_Them As Global.System.Windows.Forms.Button
    Friend WithEvents Button4 As Global.System.Windows.Forms.Button
    Friend WithEvents btn_XuatMatCat As Global.System.Windows.Forms.Button
    ''' <summary>
    ''' Every column below is a text box column, so each cell is edited through a text box and the
    ''' column type does not limit its value to a number.
    ''' </summary>
    Friend WithEvents Data123 As Global.System.Windows.Forms.DataGridView
    Friend WithEvents STT As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Mahieu As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DonVi As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cong As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dongia As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ten As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents sl As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dai As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rong As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cao As Global.System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level makes this a private field, and as a Point structure it starts at (0, 0)
    ''' rather than Nothing.
    ''' </summary>
    Dim lastMousePosition As Point
    ''' <summary>
    ''' Because this field is Public, any code that holds the form can read or replace this path. It
    ''' is Nothing until set, so calling string members on it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Public SYS_File_Project_mong_doi As String


    ''' <summary>
    ''' This field is private and stays Nothing until assigned, so any member access before then
    ''' throws NullReferenceException.
    ''' </summary>
    Dim _VMDTimThay As mdl_them_sua_xoa_MOD.mod1
End Class
