' Sets up a form that works against the active AutoCAD drawing: field initializers take the
' current document and its database as the form is built, and Dispose frees the designer
' components before the base form.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports System.Data.OleDb

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ' Nam xu dan lenh va khai norlazo bien chung su dung cho toan code
    Dim x As Integer = 10
    Dim y As Integer = 12
    Dim r As Integer = 10
    Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Relies on acDoc being declared above it, because field initializers run in declaration
    ''' order.
    ''' </summary>
    Dim acCurDb As Database = acDoc.Database
    Public KYHIEU As String = "MB"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
