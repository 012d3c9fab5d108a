' Holds the form's state (three lists of DinhMuc, three public string settings and the Excel COM
' ProgID) and handles construction and disposal, where designer components are released before the
' base form.
Imports vallavan.DuToan

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim DMS As New List(Of DinhMuc)
    Public DKL As New List(Of DinhMuc)
    Dim DGT As New List(Of DinhMuc)
    Public KYHIEU As String = "MĐ"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""
    Private Shared _xlClassId As String = "Excel.Application"

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base disposal still runs if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
