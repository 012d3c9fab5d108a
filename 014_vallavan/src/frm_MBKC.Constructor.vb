' Builds the form's controls through InitializeComponent, holds per-instance and shared settings,
' and releases designer components before base cleanup.
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private cl As New ColumnInfor
    Public KYHIEU As String = "MBKC"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""

    Public Shared N0 As String = "C1"
    Public Shared B0 As Double = 400
    Public Shared L0 As Double = 200
    Public Shared H0 As Double = 400
    Public Shared Bt0 As Double = 200

    ' Excel Object module
    Private Shared _xlClassId As String = "Excel.Application"
    ''' <summary>
    ''' Shared, so one list serves every instance of this form.
    ''' </summary>
    Private Shared Rows As New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so base cleanup runs even if disposing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
