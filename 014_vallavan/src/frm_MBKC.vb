' Declares part of a Windows Forms dialog: designer-generated control fields, bound for events
' through WithEvents, plus fields holding a mouse position, a starting size, a constant name
' string and a public list of VerisonState items.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.GraphicsInterface

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Imports ExcelDataReader
Imports System.Xml.Serialization
Imports System.Management
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in any part of this partial class handle these controls' events
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents btn_chuyen_MB_sxcad As System.Windows.Forms.Button
    Friend WithEvents pic_sxCAD As System.Windows.Forms.PictureBox
    Friend WithEvents lvVersion As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_add_file As System.Windows.Forms.Button
    Friend WithEvents btn_open_file As System.Windows.Forms.Button
    Friend WithEvents btn_save_file As System.Windows.Forms.Button
    Friend WithEvents bt_delete_file As System.Windows.Forms.Button
    Friend WithEvents btn_del_all_y As System.Windows.Forms.Button
    Friend WithEvents btn_del_all_x As System.Windows.Forms.Button
    Friend WithEvents btn_del_all_H As System.Windows.Forms.Button

    ''' <summary>
    ''' Holds (0,0) until code assigns a position.
    ''' </summary>
    Private lastMousePosition As System.Drawing.Point
    Const AppName As String = "MIVELIA.VeHinhHop.MBC"
    ''' <summary>
    ''' Starts as an empty 0 by 0 Size until assigned.
    ''' </summary>
    Dim initialSize As System.Drawing.Size
    ''' <summary>
    ''' Public and Nothing until a list is created, so any caller must create it before adding
    ''' items.
    ''' </summary>
    Public DATA_VERSION As List(Of VerisonState)

End Class
