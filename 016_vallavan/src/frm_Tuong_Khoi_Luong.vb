' Declares the controls and working data of a Windows Forms window inside an AutoCAD plug-in, with
' designer-style construction and cleanup. The constructor builds the controls, and every field's
' list starts empty and is shared by the rest of the class. Dispose releases the component
' container before the base form.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Tuong_Khoi_Luong
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The WithEvents fields let event handlers elsewhere in the class bind to these buttons and
    ''' toolstrip labels by name through Handles clauses.
    ''' </summary>
    Friend WithEvents btn_lay_khoi_luong As Button
    Friend WithEvents btn_xuat_excel As Button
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
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents btn_excel_Link As Button
    ''' <summary>
    ''' Each column field is one column of a DataGridView; the field names are what code uses to
    ''' reach each column.
    ''' </summary>
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents Mahieu As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn
    Friend WithEvents ten As DataGridViewTextBoxColumn
    Friend WithEvents sl As DataGridViewTextBoxColumn
    Friend WithEvents Dai As DataGridViewTextBoxColumn
    Friend WithEvents rong As DataGridViewTextBoxColumn
    Friend WithEvents cao As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Every list below is created with the form, so code can add to it without a null check.
    ''' </summary>
    Dim DMS As New List(Of DuToan.DinhMuc)

    ''' <summary>
    ''' DKL is the only Public field, so code outside this class can read or replace it directly.
    ''' </summary>
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    Dim MBS As New List(Of Mat_Bang_Dam.GiangMong)
    Dim intersections_top As New List(Of Autodesk.AutoCAD.DatabaseServices.Solid3d)
    Dim intersections_bot As New List(Of Autodesk.AutoCAD.DatabaseServices.Solid3d)
    Dim ThepSan As New List(Of Mat_Bang_Dam.CauKienInfor)

    ''' <summary>
    ''' Floor has no initializer and stays Nothing until something assigns it.
    ''' </summary>
    Dim Floor As Mat_Bang_Dam.FloorSumary

    ''' <summary>
    ''' InitializeComponent must run first so that the control fields are set before anything uses
    ''' them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if components.Dispose throws.
        Try
            ' The container is disposed only on an explicit Dispose, not from a finalizer, and
            ' only when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
