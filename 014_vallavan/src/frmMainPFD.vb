' Declares a designer-generated Windows Forms window whose fields hold its buttons, labels, text
' boxes, tab page, group boxes, list view, picture boxes and a six-column data grid, alongside
' form-level state. That state is three lists of DuToan.DinhMuc, a set of mouse-drag values,
' string settings and a list of VerisonState records, all plain fields with no initializers. The
' Acad alias names the AutoCAD Application class, and the other imports bring Excel reading,
' component-model and interop types into scope.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports ExcelDataReader
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class subscribe to each control's events through Handles
    ''' clauses; every one of these fields is Nothing until a control is assigned, so touching one
    ''' earlier throws NullReferenceException.
    ''' </summary>
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents btn_new_project As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents So_Luong_Dai As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents btn_copy_excel As System.Windows.Forms.Button
    Friend WithEvents btn_xuat_excel As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtVersionName As System.Windows.Forms.TextBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_open_file As System.Windows.Forms.Button
    Friend WithEvents btn_Save_file As System.Windows.Forms.Button
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button
    Friend WithEvents Data123 As System.Windows.Forms.DataGridView
    Friend WithEvents txt_tong_gia_tri_cong_trinh As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each grid column is a DataGridViewTextBoxColumn, so its cells are edited and shown as text.
    ''' </summary>
    Friend WithEvents STT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DonVi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cong As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dongia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Only DKL is Public, so other code holding the form can read or replace it, while DMS and DGT
    ''' stay inside the class; all three start as Nothing.
    ''' </summary>
    Private DMS As List(Of DuToan.DinhMuc)
    Public DKL As List(Of DuToan.DinhMuc)
    Private DGT As List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Point and Size are structures, so these drag fields start at (0,0) and zero size, and drag
    ''' starts False rather than Nothing.
    ''' </summary>
    Private lastMousePosition As Point
    Private drag As Boolean
    Private dragCursor As Point
    Private dragForm As Point
    Private initialSize As Size
    ''' <summary>
    ''' These public fields start as Nothing rather than empty strings or an empty list, so callers
    ''' must assign them before use.
    ''' </summary>
    Public KYHIEU As String
    Public PATH_FILE_USER_STORE As String
    Public DATA_VERSION As List(Of VerisonState)
    Public NameVersion As String
End Class
