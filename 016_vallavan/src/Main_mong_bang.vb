' Declares the state of an AutoCAD-hosted Windows Form: its toolbar, input controls and picture
' boxes, public fields that outside code can read or set, and private drawing and mouse state. No
' logic lives here. Other partial parts of the class must create the controls, fill the fields and
' draw into the bitmap.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls with Handles clauses, and assigning a new
    ''' control to a field moves those bindings to it.
    ''' </summary>
    Friend WithEvents ToolStrip1 As ToolStrip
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
    Friend WithEvents TS_sl_excel As ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents txtL As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Label37 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtdktruc As TextBox
    Friend WithEvents pic_mb_trai As PictureBox
    Friend WithEvents pic_mb_phai As PictureBox
    Friend WithEvents cob_co_cot As CheckBox

    Public TenCauKien As String
    Public SoLuong As Integer
    ''' <summary>
    ''' In VB a single As clause types every name before it, so Lm and Bm are both Double.
    ''' </summary>
    Public Lm, Bm As Double

    Public B1, H1, H2, HD, BD, CDM As Double
    ''' <summary>
    ''' All of these share the one As Double, so even the SL_-prefixed names hold Double values, not
    ''' Integer.
    ''' </summary>
    Public Fi_1, A_1, Fi_2, A_2, SL_3_1, Fi_3_1, SL_3_2, Fi_3_2, SL_4_1, Fi_4_1, SL_4_2, Fi_4_2, Fi_5, A_5, SL_6, Fi_6, Fi_7, A_7 As Double
    Private algbottom As Integer
    Private algleft As Integer
    ''' <summary>
    ''' Kept as fields so the same Bitmap and Graphics last across method calls.
    ''' </summary>
    Private bmp As Bitmap
    Private color As Color
    Private g As Graphics

    Private h0 As Double
    Private h3 As Double
    Private k As Integer
    ''' <summary>
    ''' Both mox and moy are Integer, and both rp and lastMousePosition are Point.
    ''' </summary>
    Private mox, moy As Integer
    Private rp, lastMousePosition As Point


    Private maxsl As Integer

    ''' <summary>
    ''' Reference fields start as Nothing, so this list must be assigned before use.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)

End Class
