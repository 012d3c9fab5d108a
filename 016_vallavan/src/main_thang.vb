' Holds the designer-side half of the partial form main_thang: the component container and the
' controls the form shows, each declared Friend WithEvents so that Handles clauses in the class
' can bind to their events. It also holds public fields that other code sets and reads on a form
' instance. All of these are plain fields with no initial value, so each is Nothing until the
' designer setup or a caller assigns it.
Imports sxCAD_NET10.sxCAD_Class
Imports Newtonsoft.Json



<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control below stays Nothing until the designer's initialisation creates it, so no
    ''' event handler or caller should touch one before the form is built.
    ''' </summary>
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' TextBox contents are strings, so any numeric use of these inputs has to parse them first.
    ''' </summary>
    Friend WithEvents txt_so_luong As TextBox
    Friend WithEvents so_bac_doan_B2 As TextBox
    Friend WithEvents Label51 As Label
    Friend WithEvents so_bac_doan_L2 As TextBox
    Friend WithEvents Label48 As Label
    Friend WithEvents GroupBox1 As GroupBox
    ''' <summary>
    ''' RadioButtons exclude each other only among those that share a parent container, so the
    ''' controls' placement decides which of these five choices are exclusive.
    ''' </summary>
    Friend WithEvents Ziczac1 As RadioButton
    Friend WithEvents Ziczac2 As RadioButton
    Friend WithEvents thang_loai1 As RadioButton
    Friend WithEvents thang_loai3 As RadioButton
    Friend WithEvents thang_loai2 As RadioButton
    Friend WithEvents Button7 As Button
    Friend WithEvents Label46 As Label
    Friend WithEvents Ten_Thang As TextBox
    Friend WithEvents btnVe As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cb_dai As CheckBox
    Friend WithEvents Label38 As Label
    Friend WithEvents fa88 As TextBox
    Friend WithEvents Label39 As Label
    ''' <summary>
    ''' The option controls come in eight name pairs, ComboBox faN with TextBox faNN for N from 1 to
    ''' 8; renaming one side breaks that pattern.
    ''' </summary>
    Friend WithEvents fa8 As ComboBox
    Friend WithEvents Label43 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents fa77 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents fa7 As ComboBox
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents fa66 As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents fa6 As ComboBox
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents fa55 As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents fa5 As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents fa44 As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents fa4 As ComboBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents fa33 As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents fa3 As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents fa1 As ComboBox
    Friend WithEvents Label70 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents Label67 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents fa22 As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents fa11 As TextBox
    Friend WithEvents fa2 As ComboBox
    Friend WithEvents Label66 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents Label56 As Label
    Friend WithEvents Thang_B3 As TextBox
    Friend WithEvents Label57 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Thang_L22 As TextBox
    Friend WithEvents Label47 As Label
    Friend WithEvents Thang_H3 As TextBox
    Friend WithEvents lblh3 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Thang_Hbn As TextBox
    ''' <summary>
    ''' These ToolStripLabels sit between separators and act as toolbar entries; a ToolStripLabel
    ''' can still raise Click for a handler to use.
    ''' </summary>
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
    Friend WithEvents TS_sl_excel As ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents txt_BBac As TextBox
    ''' <summary>
    ''' A LinkLabel raises LinkClicked when its link text is pressed, so it needs its own handler
    ''' rather than Click.
    ''' </summary>
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label13 As Label
    Friend WithEvents bTKL_cad As Button

    'Khai norlazo Form Thang '
    Public KYHIEU As String
    ''' <summary>
    ''' Empty until assigned; code that builds file paths from it must check for Nothing first.
    ''' </summary>
    Public PATH_FILE_USER_STORE As String
    ''' <summary>
    ''' The list itself is not created here, so a caller must assign a new List before calling Add
    ''' or iterating over it.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)
    ''' <summary>
    ''' Like the other public fields, this is set from outside and has no default value.
    ''' </summary>
    Public NameVersion As String

End Class
