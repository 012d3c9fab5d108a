' Constructor and disposal part of a Windows Forms form: it builds the designer controls, keeps
' three lists of DuToan.DinhMuc plus a symbol string defaulting to "MOD", and frees designer
' components when the form is disposed.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports System.Data.OleDb
Imports System.ComponentModel.Design
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' COM ProgID of Excel, shared by every instance of the form.
    ''' </summary>
    Private Shared _xlClassId As String = "Excel.Application"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Dim at class level makes DMS and DGT private; only DKL is public.
    ''' </summary>
    Dim DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    Public KYHIEU As String = "MOD"

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on explicit disposal, not from the finalizer
            ' path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
