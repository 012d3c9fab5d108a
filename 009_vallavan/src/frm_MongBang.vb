' Declares part of a Windows Forms dialog that captures AutoCAD's active document and its database
' when it is constructed, and releases its designer components when disposed.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Windows.Forms
Imports System.Math


Imports sxlibrary.Functions
Imports sxlibrary.PDataForm
Imports sxlibrary.Varibles


Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A drawing must be active when the form is created, because these initializers run before New
    ''' and the next field reads this document's Database.
    ''' </summary>
    Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    Dim acCurDb As Database = acDoc.Database
    Dim pt As Point3d = Point3d.Origin
    Dim x As Integer = 10, y As Integer = 12, r As Integer = 10, drag As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if releasing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
