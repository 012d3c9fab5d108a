' Declares the controls of a designer-managed Windows Forms window and a few state fields. The
' controls are text boxes, combo boxes, labels, tab pages, group boxes, radio buttons, check boxes
' and picture boxes. Every control is a Friend WithEvents field, so handlers bound with Handles
' clauses move to whatever instance is assigned to the field. The fields stay Nothing until
' controls are created and assigned, so they must not be touched before that.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Management
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' Fa_55 is a TextBox and Fa_5 is a ComboBox, and their names differ only by a repeated digit,
    ''' so check the type before reading Text or SelectedItem; the txt_T_fa pairs follow the same
    ''' pattern.
    ''' </summary>
    Friend WithEvents Fa_55 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Fa_5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_T_fa33 As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txt_T_fa3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txt_T_fa22 As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txt_T_fa2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txt_T_fa11 As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents txt_T_fa1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons exclude each other only among siblings in the same parent container, so these
    ''' two switch each other off only if they share one.
    ''' </summary>
    Friend WithEvents rdo_bo_tri_thep_tuong As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Khong_bo_tri_thep_tuong As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_L_noi As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    ''' <summary>
    ''' These are independent check boxes, so both, either or neither may be checked.
    ''' </summary>
    Friend WithEvents cb_noi_thep_duoi As System.Windows.Forms.CheckBox
    Friend WithEvents cb_noi_thep_tren As System.Windows.Forms.CheckBox
    Friend WithEvents txt_L_be_moc As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' A Decimal field defaults to 0 until it is assigned.
    ''' </summary>
    Public LOAI_BE As Decimal
    ''' <summary>
    ''' Size and Point are structures, so until they are set these hold an empty size and the point
    ''' (0,0), never Nothing.
    ''' </summary>
    Private initialSize As Size
    Private lastMousePosition As Point
End Class
