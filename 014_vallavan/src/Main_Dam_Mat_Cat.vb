' Declares, as WithEvents fields, the controls of a Windows Forms dialog: picture boxes, labels,
' text boxes, combo boxes, a check box, group boxes, a link label and a button. It also declares
' private state for dragging the window and for its starting size, plus one public string field.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Transactions
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports ExcelDataReader
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports System.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_Dam_Mat_Cat
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring each control WithEvents lets Handles clauses attach event handlers to it, and
    ''' assigning a new control to the field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents Pic234 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic3 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic33 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic334 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic34 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents so_luong_dam As System.Windows.Forms.TextBox
    Friend WithEvents Check_thep6 As System.Windows.Forms.CheckBox
    Friend WithEvents fa66 As System.Windows.Forms.ComboBox
    Friend WithEvents la66 As System.Windows.Forms.Label
    Friend WithEvents fa6 As System.Windows.Forms.ComboBox
    Friend WithEvents la6 As System.Windows.Forms.Label
    Friend WithEvents fa77 As System.Windows.Forms.TextBox
    Friend WithEvents la777 As System.Windows.Forms.Label
    Friend WithEvents fa7 As System.Windows.Forms.ComboBox
    Friend WithEvents la7 As System.Windows.Forms.Label
    Friend WithEvents la77 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tongcheck As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_lay_KT As System.Windows.Forms.Button

    ''' <summary>
    ''' Until assigned, drag is False and both Point fields hold the point (0, 0).
    ''' </summary>
    Private drag As Boolean
    Private dragCursor As Point
    Private dragForm As Point
    ''' <summary>
    ''' Public and uninitialized, so it is Nothing until a caller sets it; code that reads it must
    ''' allow for Nothing.
    ''' </summary>
    Public SYS_File_Project_thang As String

    ''' <summary>
    ''' Until assigned, this holds the default Size of 0 by 0.
    ''' </summary>
    Private initialSize As Size
End Class
