' Declares, as a designer partial class, the controls of a Windows Forms window hosted in AutoCAD:
' two tab pages, grouped text boxes and combo boxes, radio buttons beside picture boxes, action
' buttons and a tool strip of labels. Every control is a Friend WithEvents field, so handlers
' elsewhere in the class can bind to it with Handles clauses. The constructor must call
' InitializeComponent before any of these fields are read. Dispose releases the designer's
' component container and then the form itself.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each field stays Nothing until InitializeComponent assigns it. Assigning a new control to a
    ''' WithEvents field moves any Handles-bound handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNgamTuong As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Pic_o_Vang As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtA4 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    ''' <summary>
    ''' The txtFi fields, and txtSL1 below, are ComboBoxes while the matching txtA fields are
    ''' TextBoxes. Code reading them must use ComboBox members such as Text or SelectedItem, not
    ''' assume a TextBox because of the shared txt prefix.
    ''' </summary>
    Friend WithEvents txtFi4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtA3 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtFi3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtA2 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtFi2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtFi1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtSL1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtH2 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtH1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtB2 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtB1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnVe As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtCDO As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Pic_MelroNia As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' When these radio buttons share a parent container, Windows Forms lets only one of them be
    ''' checked at a time.
    ''' </summary>
    Friend WithEvents Ra_o_vang As System.Windows.Forms.RadioButton
    Friend WithEvents Ra_melronia As System.Windows.Forms.RadioButton
    Friend WithEvents Ra_melronia_dung As System.Windows.Forms.RadioButton
    Friend WithEvents Pic_melronia_dung As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' txt_melronia is a Label, so it displays text but does not take input.
    ''' </summary>
    Friend WithEvents txt_melronia As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents cob_tuong_xay As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' These tool strip items are ToolStripLabels, not buttons, so any action on them must come
    ''' from their Click events.
    ''' </summary>
    Friend WithEvents ts_Open As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Save As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_zalo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_facebook As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_youtube As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_web As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_link_video As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button

    ''' <summary>
    ''' drag starts False. dragCursor and dragForm are value-type Points, so each defaults to (0, 0)
    ''' until assigned.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point

    ''' <summary>
    ''' InitializeComponent must run first because it creates and assigns every control field;
    ''' touching a control before this call would hit Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the components throws,
        ' so the form's own resources are still released.
        Try
            ' disposing is False when the call comes from the finalizer, where other managed
            ' objects must not be touched. components can also be Nothing when the form holds no
            ' designer-managed components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes disposing through so the base Form applies the same managed-versus-unmanaged
            ' rule to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
