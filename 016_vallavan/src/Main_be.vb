' Declares the controls of a Windows Forms form, plus two plain fields. Every control field is
' Friend WithEvents, so any Handles clause in this class is attached when the field is assigned,
' and moves to the new object if the field is reassigned. The controls include a tab control,
' three tab pages, text and combo inputs, radio buttons, check boxes, a picture box, a tool strip
' and a button. LOAI_BE is a public Decimal, and lastMousePosition is a private Point that starts
' at (0, 0).
Imports System.Windows.Forms

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Text.Json

Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.DatabaseServices

Imports Microsoft.Win32


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label34 As Label
    Friend WithEvents Label26 As Label
    ''' <summary>
    ''' Friend scope lets any code in the same assembly read or replace this control, not only this
    ''' form.
    ''' </summary>
    Friend WithEvents Fa_55 As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Fa_5 As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents txt_T_fa33 As TextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents txt_T_fa3 As ComboBox
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents txt_T_fa22 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents txt_T_fa2 As ComboBox
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents txt_T_fa11 As TextBox
    Friend WithEvents Label48 As Label
    Friend WithEvents txt_T_fa1 As ComboBox
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents GroupBox5 As GroupBox
    ''' <summary>
    ''' When these two radio buttons share one parent container, WinForms keeps them mutually
    ''' exclusive, so checking one clears the other.
    ''' </summary>
    Friend WithEvents rdo_bo_tri_thep_tuong As RadioButton
    Friend WithEvents rdo_Khong_bo_tri_thep_tuong As RadioButton
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents txt_L_noi As TextBox
    Friend WithEvents Label45 As Label
    ''' <summary>
    ''' Unlike the radio buttons, these two check boxes are independent and may both be checked or
    ''' both cleared.
    ''' </summary>
    Friend WithEvents cb_noi_thep_duoi As CheckBox
    Friend WithEvents cb_noi_thep_tren As CheckBox
    Friend WithEvents txt_L_be_moc As TextBox
    Friend WithEvents Label53 As Label
    Friend WithEvents PictureBox9 As PictureBox
    Friend WithEvents ToolStrip1 As ToolStrip
    ''' <summary>
    ''' The tool strip entries are ToolStripLabel items rather than buttons, but they still raise
    ''' Click; the separators between them raise no events of their own.
    ''' </summary>
    Friend WithEvents ts_Open As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ts_Save As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsb_zalo As ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents tsb_facebook As ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents tsb_youtube As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tsb_web As ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents TabPage3 As TabPage
    ''' <summary>
    ''' A LinkLabel only raises LinkClicked, and opening any target is left to a handler.
    ''' </summary>
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label41 As Label
    Friend WithEvents bTKL_cad As Button

    ''' <summary>
    ''' This field is Public and not WithEvents, so any code holding the form can set it without
    ''' raising an event here. Until it is assigned it holds 0D.
    ''' </summary>
    Public LOAI_BE As Decimal
    ' xư lý quá trình di chuyển khung 
    Private lastMousePosition As Point
End Class
