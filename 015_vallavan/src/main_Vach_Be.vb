' Declares main_Vach_Be as a designer-generated partial Windows Forms window. It holds the control
' fields, a Graphics field, a stored mouse position and an extra check box, and its constructor
' calls InitializeComponent. Dispose frees the components container before handing off to the base
' form.
Imports Autodesk.AutoCAD.PlottingServices
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), not during
            ' finalization, and is skipped when it is Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These controls are WithEvents, so methods with Handles clauses can attach to their events.
    ''' </summary>
    Friend WithEvents Label12 As Label
    Friend WithEvents txt_CDN_V As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txt_Ten_V As TextBox
    Friend WithEvents btn_new_project As Button
    Friend WithEvents cob_LOAI_VACH As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btn_save As Button
    Friend WithEvents btn_Open As Button
    Friend WithEvents btn_Autocad As Button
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
    Friend WithEvents tsb_cad As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel

    Dim g As Graphics
    ''' <summary>
    ''' Holds Point.Empty, that is (0, 0), until something assigns it.
    ''' </summary>
    Private lastMousePosition As Point
    ''' <summary>
    ''' This check box is created as a field initializer, before the constructor body runs. It is
    ''' not WithEvents, so Handles clauses cannot bind to it.
    ''' </summary>
    Private chb_THEP_VAT_GOC As New System.Windows.Forms.CheckBox

    ''' <summary>
    ''' The field initializers above have already run when InitializeComponent is called here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
