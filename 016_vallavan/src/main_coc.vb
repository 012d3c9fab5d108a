' Declares the controls of a Windows Forms form as fields on one partial part of the form class:
' labels, text boxes, a picture box, a button, a tool strip with its labels and separators, and a
' check box. It also holds one Point field that other parts of the same class share. The Imports
' at the top apply only to this file, not to other partial parts of the class.
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports ExcelDataReader
Imports Microsoft.VisualBasic.Logging
Imports System.Runtime.CompilerServices
Imports vallavan.CoordinateConverter
Imports Autodesk.AutoCAD.Ribbon
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Interop.Common
Imports CutSteelquameLin.ETABSload
Imports System.Resources
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the assembly, and WithEvents lets
    ''' methods anywhere in the class attach to it with a Handles clause. Assigning a new control to
    ''' the field moves those handlers to that control.
    ''' </summary>
    Friend WithEvents Label108 As Label
    Friend WithEvents Label109 As Label
    Friend WithEvents Label110 As Label
    Friend WithEvents Label111 As Label
    Friend WithEvents Label112 As Label
    Friend WithEvents Label114 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txt_cao_ma As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txt_dai_thep_mui As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txt_so_luoi_thep As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnVe As Button
    ''' <summary>
    ''' Each tool strip label is followed by a ToolStripSeparator, except the last one,
    ''' tsb_link_video.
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
    Friend WithEvents cCococThan As CheckBox

    ''' <summary>
    ''' This field is not WithEvents, so it raises no events; as a Point structure it holds (0, 0)
    ''' until code assigns it.
    ''' </summary>
    Private lastMousePosition As Point

End Class
