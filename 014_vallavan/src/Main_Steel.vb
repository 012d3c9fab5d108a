' Declares the controls of a Windows Forms window as Friend WithEvents fields: a combo box,
' picture boxes, three panels that each sit above labels and text boxes, a second combo box, save
' and open file dialogs, a button, a group box and four more picture boxes. The Friend access lets
' any code in the same assembly reach these controls.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field starts as Nothing until a control is assigned, so reading its
    ''' properties before then throws a NullReferenceException. Assigning a new control detaches any
    ''' Handles-bound handlers from the old one and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Cob_LoaiToHop As System.Windows.Forms.ComboBox
    Friend WithEvents Picth_L As System.Windows.Forms.PictureBox
    Friend WithEvents Picth_H As System.Windows.Forms.PictureBox
    Friend WithEvents Picth_T As System.Windows.Forms.PictureBox
    Friend WithEvents Picth_CU As System.Windows.Forms.PictureBox
    Friend WithEvents Picth_Hop As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Panel_ThepOng and its five labels and two text boxes are declared together. Like every
    ''' TextBox here, txtDKOng and txtDayOng hold strings, so any numeric use must parse them and
    ''' deal with empty or non-numeric text.
    ''' </summary>
    Friend WithEvents Panel_ThepOng As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDKOng As System.Windows.Forms.TextBox
    Friend WithEvents txtDayOng As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Cob_ThepKhac As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Panel_ThepBan is followed by three text boxes: txt_DayBan, txt_RongBan and txt_daiBan.
    ''' </summary>
    Friend WithEvents Panel_ThepBan As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_DayBan As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_RongBan As System.Windows.Forms.TextBox
    Friend WithEvents txt_daiBan As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Panel_ThepTron is followed by a single text box, txtDkTron.
    ''' </summary>
    Friend WithEvents Panel_ThepTron As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtDkTron As System.Windows.Forms.TextBox
    Friend WithEvents PicThepTron As System.Windows.Forms.PictureBox
    Friend WithEvents PicThepBan As System.Windows.Forms.PictureBox
    Friend WithEvents PicThepOng As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A file dialog holds no chosen path until ShowDialog returns DialogResult.OK; only then is
    ''' FileName meaningful.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' n is an Integer field, so it starts at 0 for each new form instance.
    ''' </summary>
    Dim n As Integer
End Class
