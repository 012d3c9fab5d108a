' Part of the form class: drag-tracking fields, a shared index starting at zero into four view
' command strings, a constructor building designer controls, and disposal of designer components.
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private drag As Boolean = False
    Private lastMousePosition As Point
    Private dragCursor As Point
    Private dragForm As Point
    Private Shared iso As Integer = 0
    ''' <summary>
    ''' Shared, so all form instances see one list and one index.
    ''' </summary>
    Private Shared viewIsos As List(Of String) = New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally, so the base form is disposed even if component disposal throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
