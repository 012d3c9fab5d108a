' Declares a Windows Forms form class marked as designer-generated, importing AutoCAD, database,
' Excel reading, cryptography and system management namespaces alongside the form types. Its state
' is a set of buttons, labels, text boxes, radio buttons, picture boxes, a check box, a link label
' and group boxes held as event-capable fields, plus a few plain fields for a drag flag with two
' points, a public project path string and a size.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.Management
Imports System.Environment
Imports talvoVik
Imports ExcelDataReader
Imports System.Security.Cryptography
Imports vallavan.Global_Nhan
Imports icadApp
Imports vallavan.doan_thanh
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_thang_bo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is declared WithEvents, so a Handles clause can bind to that control's
    ''' events, and assigning a different control to the field moves those handlers onto the new
    ''' instance.
    ''' </summary>
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Thang_H3 As System.Windows.Forms.TextBox
    Friend WithEvents lblh3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents thang_hai_ve As System.Windows.Forms.RadioButton
    Friend WithEvents thang_cuon As System.Windows.Forms.RadioButton
    Friend WithEvents thang_ba_ve As System.Windows.Forms.RadioButton
    Friend WithEvents pic3_ve As System.Windows.Forms.PictureBox
    Friend WithEvents mb_thang_3ve As System.Windows.Forms.PictureBox
    Friend WithEvents Ziczac1 As System.Windows.Forms.RadioButton
    Friend WithEvents Ziczac2 As System.Windows.Forms.RadioButton
    Friend WithEvents mb_thang_ziczac1 As System.Windows.Forms.PictureBox
    Friend WithEvents mb_thang_ziczac2 As System.Windows.Forms.PictureBox
    Friend WithEvents mc_ziczac1 As System.Windows.Forms.PictureBox
    Friend WithEvents mc_ziczac2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents so_bac_doan_L2 As System.Windows.Forms.TextBox
    Friend WithEvents so_bac_doan_B2 As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Cao_bac_B1 As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents cb_dai As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_so_luong As TextBox

    ''' <summary>
    ''' Dim at class level makes these three fields Private; drag starts as False and both Point
    ''' fields start at (0,0) until code assigns them.
    ''' </summary>
    Dim drag As Boolean
    Dim dragCursor As Point
    Dim dragForm As Point
    ''' <summary>
    ''' Public, so code outside the form can read or set this path; it holds Nothing until assigned.
    ''' </summary>
    Public SYS_File_Project_thang As String
    ''' <summary>
    ''' Starts as Size.Empty, a width and height of 0, until assigned.
    ''' </summary>
    Private initialSize As Size
End Class
