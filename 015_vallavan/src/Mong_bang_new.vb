Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Documents
Imports System.Windows.Forms.AxHost
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Newtonsoft.Json.Linq

Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are touched only on explicit disposal; when disposing is False they may
            ' already have been finalized.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form still releases its resources even if disposing the
            ' component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Dim x As Integer = 10
    Dim y As Integer = 12
    Dim r As Integer = 3
    Dim currentFilePathNP As String = String.Empty ' Thêm biến lưu đường dẫn file
End Class
