' Holds a level-only selection flag, shared default values N0 through Bt0 and a current file path,
' and disposes the form's components before the base form.
Imports sxctct
Imports ExcelDataReader
Imports Microsoft.SqlServer.Server
Imports System.Windows.Media.Animation
Imports System.Drawing.Drawing2D

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Property SelectLevelOnly As Boolean = False

    ''' <summary>
    ''' Shared fields belong to the class, so a change made through any instance is seen by every
    ''' frm_MBKC instance.
    ''' </summary>
    Public Shared N0 As String = "C1"
    Public Shared B0 As Double = 400
    Public Shared L0 As Double = 200
    Public Shared H0 As Double = 400
    Public Shared Bt0 As Double = 200
    Dim currentFilePathNP As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base form is still disposed even if disposing components throws.
        Try
            ' Components are released only on an explicit Dispose call, not from a finalizer, and
            ' only when they were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


#Region "Button Event"



#End Region


#Region "Form Event"

#End Region


End Class
