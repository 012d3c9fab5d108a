' Declares the fields of a partial Windows Forms form: the controls the form hosts and a few
' form-level values. The controls are Friend WithEvents fields, so any code in the assembly can
' reach them, and methods with Handles clauses stay wired to them. The other fields are private
' state shared by every part of the partial class. None of them is given a value here, so each
' starts at its type's default. The AutoCAD, Excel and interop imports apply to this file only.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds components that are disposed together with the form. It stays Nothing until assigned,
    ''' so code that uses it must allow for that.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents makes each field a property. Assigning a new control detaches Handles-bound
    ''' methods from the old control and attaches them to the new one, and assigning Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txt_X_Cot As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btn_Sua_tang As System.Windows.Forms.Button
    Friend WithEvents Liv_H As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader24 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txt_Cao_Cot As System.Windows.Forms.TextBox
    Friend WithEvents btn_Xoa_tang As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btn_Them_tang As System.Windows.Forms.Button
    Friend WithEvents txt_Y1_Cot As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_copy_excel As System.Windows.Forms.Button
    Friend WithEvents btn_layKL As System.Windows.Forms.Button
    Friend WithEvents btn_xuat_excel As System.Windows.Forms.Button
    ''' <summary>
    ''' Each grid and its column fields are separate objects, so code that reads a column through
    ''' its field relies on that column still belonging to this grid.
    ''' </summary>
    Friend WithEvents Data123 As System.Windows.Forms.DataGridView
    Friend WithEvents STT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DonVi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cong As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tab_mb_cot As System.Windows.Forms.TabPage
    Friend WithEvents brn_copy_ra_excel As System.Windows.Forms.Button
    Friend WithEvents btn_xuat_mb_cot As System.Windows.Forms.Button
    Friend WithEvents Data As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btn_tk_mb_cot As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Y1cot As System.Windows.Forms.Button
    Friend WithEvents btn_Ycot As System.Windows.Forms.Button
    Friend WithEvents btn_X1cot As System.Windows.Forms.Button
    Friend WithEvents btn_Xcot As System.Windows.Forms.Button
    Friend WithEvents btn_hoan_thien_MB_cot As System.Windows.Forms.Button
    Friend WithEvents btn_chuyen_MB_vallavan As System.Windows.Forms.Button
    Friend WithEvents tbTienTo As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_Y1cot As System.Windows.Forms.TextBox
    Friend WithEvents btn_chen_cot As System.Windows.Forms.Button
    Friend WithEvents btn_chen_nhieu_cot As System.Windows.Forms.Button
    Friend WithEvents txt_X1cot As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txt_Xcot As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txt_Ycot As System.Windows.Forms.TextBox
    Friend WithEvents txtVersionName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_open_file As System.Windows.Forms.Button
    Friend WithEvents btn_save_file As System.Windows.Forms.Button
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button

    ''' <summary>
    ''' A Dim at class level declares a Private field. This reference is Nothing until some code
    ''' stores a tab page in it, so any read must handle that case.
    ''' </summary>
    Dim lastTabPageUsed As TabPage
    Dim u As Double
    Dim k, n As Integer
    ''' <summary>
    ''' These integer pairs start at zero, and the Boolean flag below starts at False.
    ''' </summary>
    Dim mox, moy As Integer
    Dim moxo, moyo As Integer
    Dim mov As Boolean
    Dim bmp As Bitmap
    Dim g As Graphics
    ''' <summary>
    ''' Point is a structure, so this field starts at (0, 0) rather than Nothing. By value alone, an
    ''' unset position cannot be told from a real position at the origin.
    ''' </summary>
    Dim lastMousePosition As Point
    ''' <summary>
    ''' As a Const, the string is fixed at compile time, is shared by every instance and cannot be
    ''' changed at run time.
    ''' </summary>
    Const AppName As String = "MIVELIA.VeHinhHop.MBC"
    ''' <summary>
    ''' Size is a structure, so until it is assigned this field reads as 0 by 0.
    ''' </summary>
    Dim initialSize As Size

    ''' <summary>
    ''' This field is public and declared without New, so it holds Nothing until some code assigns a
    ''' list. Calling Add or iterating over it before then raises a NullReferenceException.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)
End Class
