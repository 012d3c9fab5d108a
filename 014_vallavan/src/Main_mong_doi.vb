' Declares the state of a Windows Forms dialog that inherits Form. It holds labels, text boxes,
' buttons, a tab control, picture boxes, a version list view and a six-column grid. Each is
' declared Friend WithEvents, so Handles clauses can bind to its events. It also keeps plain
' fields that persist for the form's lifetime: a mouse position, a size, a file path string and a
' list of version states.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields can be named in Handles clauses, and reassigning one moves those handlers
    ''' to the new control.
    ''' </summary>
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_sl_mong As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btn_copy_excel As System.Windows.Forms.Button
    Friend WithEvents btn_xuat_excel As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents thep_duoi_x As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_Open_file As System.Windows.Forms.Button
    Friend WithEvents btn_save_file As System.Windows.Forms.Button
    Friend WithEvents txtVersionName As System.Windows.Forms.TextBox
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The grid's six text columns are declared below as separate fields, so code can reach each
    ''' column by name rather than by index.
    ''' </summary>
    Friend WithEvents Data123 As System.Windows.Forms.DataGridView
    Friend WithEvents STT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DonVi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cong As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dongia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Being a field, this value survives between separate event calls, unlike a local variable.
    ''' </summary>
    Private lastMousePosition As Point
    ''' <summary>
    ''' A String field starts as Nothing until assigned, so readers must handle Nothing as well as
    ''' an empty path.
    ''' </summary>
    Public SYS_File_Project_mong_doi As String

    ''' <summary>
    ''' Size is a structure, so this holds zero width and height until it is set.
    ''' </summary>
    Private initialSize As Size

    ''' <summary>
    ''' The list starts as Nothing, so it must be created before any Add or loop.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)

End Class
