' Partial Windows Forms class used from AutoCAD that holds per-form lists of DuToan.DinhMuc, a
' file path, layout integers and a language flag, plus a shared index and four view command
' strings shared by every instance.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    Public currentFilePath As String = ""
    Dim x As Integer = 5
    Dim y As Integer = 5
    Dim algleft As Integer = 2
    Dim rr As Integer = 3
    Private isEnglish As Boolean = False
    ''' <summary>
    ''' Shared, so the index and list keep one value across all instances of this form; each command
    ''' string ends in a space, which AutoCAD treats as Enter.
    ''' </summary>
    Private Shared iso As Integer = 0
    Private Shared viewIsos As New List(Of String) From {
   "_-view _SEiso ",
   "_-view _SWiso ",
   "_-view _NEiso ",
   "_-view _NWiso "}

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base form is disposed even if disposing the components throws.
        Try
            ' The components are released only on an explicit Dispose, and are skipped when the
            ' designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
