' Holds the state of a Windows Forms window: three DuToan.DinhMuc lists, a key defaulting to
' "MOD", a saved mouse point and the Excel ProgID, and disposes its components.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports sxcad.CadFunctions
Imports sxcad.sxCOM.VinaDesign
Imports sxcad.Templates
Imports sxcad.VBA
Imports sxcad.sxBoxes
Imports sxCAD2015_2024.sxCAD
Partial Public Class Main_mong_doi
Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' All three lists start empty, never Nothing; only DKL is Public, so code outside the form can
    ''' reach it.
    ''' </summary>
    Dim DMS As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    Public DKL As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    Dim DGT As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    Public KYHIEU As String = "MOD"
    Dim lastMousePosition As Point
    Private Shared _xlClassId As String = "Excel.Application"

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer; Finally
            ' still runs the base disposal if this throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
