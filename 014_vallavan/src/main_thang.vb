' Declares the controls and public state fields of a Windows Forms form. The class is Partial, so
' these members merge with any other Partial declaration of main_thang into one type. Each control
' field is Friend WithEvents, so any method of the class can attach to that control's events with
' a Handles clause, and code elsewhere in the same assembly can reach the control directly. The
' last five fields are not controls but values the form keeps between events.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports ExcelDataReader
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' TextBox fields such as Thang_Hbn, Thang_H1 and Thang_B1 give their input only as a String
    ''' through Text, so any code that needs a number must parse it and decide what a blank or
    ''' non-numeric entry means.
    ''' </summary>
    Friend WithEvents Thang_Hbn As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Thang_H2 As System.Windows.Forms.TextBox
    Friend WithEvents Thang_L3 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Thang_H1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Thang_B2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Thang_B1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Thang_L1 As System.Windows.Forms.TextBox
    Friend WithEvents Thang_L2 As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    ''' <summary>
    ''' thang_loai_1 to thang_loai_4, loai_zic_1, loai_zic_2 and the social picture boxes are
    ''' PictureBoxes. Being WithEvents, their Click and other events can be handled in the class
    ''' like those of buttons.
    ''' </summary>
    Friend WithEvents thang_loai_3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Thang_Hbc As System.Windows.Forms.TextBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The two CheckBoxes toggle independently, so both, one or neither can be checked. The
    ''' RadioButton thang_loai4, with the default AutoCheck, instead clears the other radio buttons
    ''' in its container when checked.
    ''' </summary>
    Friend WithEvents dam_nghi_ban As System.Windows.Forms.CheckBox
    Friend WithEvents dam_nghi_tuong As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' With a ComboBox, whether Text can hold free input or only a listed item depends on
    ''' DropDownStyle. Reading code should pick Text or SelectedItem to match, while
    ''' txt_fa22_dam_tuong is a plain TextBox.
    ''' </summary>
    Friend WithEvents txt_fa1_dam_tuong As System.Windows.Forms.ComboBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txt_fa2_dam_tuong As System.Windows.Forms.ComboBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents txt_fa22_dam_tuong As System.Windows.Forms.TextBox
    Friend WithEvents txt_fa11_dam_tuong As System.Windows.Forms.ComboBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents txt_h_dam_tuong As System.Windows.Forms.TextBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents txt_b_dam_tuong As System.Windows.Forms.TextBox
    Friend WithEvents thang_loai_2 As System.Windows.Forms.PictureBox
    Friend WithEvents thang_loai4 As System.Windows.Forms.RadioButton
    Friend WithEvents thang_loai_1 As System.Windows.Forms.PictureBox
    Friend WithEvents thang_loai_4 As System.Windows.Forms.PictureBox
    Friend WithEvents loai_zic_1 As System.Windows.Forms.PictureBox
    Friend WithEvents loai_zic_2 As System.Windows.Forms.PictureBox
    Friend WithEvents Cao_bac_B1 As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button
    ''' <summary>
    ''' ColumnHeader14 is the only column header declared for lvVersion here.
    ''' </summary>
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_open_file As System.Windows.Forms.Button
    Friend WithEvents btn_save_file As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents Laykichthuoc As System.Windows.Forms.Button
    Friend WithEvents btn_thong_ke_thep As System.Windows.Forms.Button

    ''' <summary>
    ''' These Public fields, unlike the Friend controls, are reachable from outside the assembly.
    ''' Each String starts as Nothing until assigned.
    ''' </summary>
    Public KYHIEU As String
    Public PATH_FILE_USER_STORE As String
    ''' <summary>
    ''' DATA_VERSION starts as Nothing, so a list must be created and assigned before anything adds
    ''' to it or loops over it.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)
    Public NameVersion As String
    ''' <summary>
    ''' Dim at class level makes initialSize Private. As a structure it starts at 0 by 0, which
    ''' cannot be told apart from a recorded empty size.
    ''' </summary>
    Dim initialSize As System.Drawing.Size

End Class
