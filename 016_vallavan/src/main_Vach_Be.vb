' Defines the designer half of a Windows Forms window, declaring its controls as WithEvents fields
' and releasing its component container when the form is disposed. The constructor builds the
' layout through InitializeComponent. A few extra fields hold a Graphics reference, a checkbox
' created along with the form, and a pointer position.
Imports ETABSv1
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if disposing the
        ' container throws.
        Try
            ' Managed components are released only on an explicit dispose, and the container may
            ' be Nothing.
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
    ''' WithEvents lets handlers bind to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents txt_CDD_V As TextBox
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
    ''' This checkbox is created during field initialization, which runs before the constructor body
    ''' and therefore before InitializeComponent.
    ''' </summary>
    Dim chb_THEP_VAT_GOC As New CheckBox
    Private lastMousePosition As Point

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist before any other code uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
