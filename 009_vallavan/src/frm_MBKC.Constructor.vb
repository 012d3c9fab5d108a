' Sets up the form's state and lifetime: shared defaults and per-instance fields are initialized
' before the constructor runs InitializeComponent, and Dispose releases the designer's components
' before the base form cleans up.
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.ComponentModel

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Private m_D As New Drawing.Point
    Private Leftalg As Integer = 0
    Private Topalg As Integer = 0
    Private cl As ColumnInfor = New ColumnInfor
    Public KYHIEU As String = "MBKC"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""
    Private Shared _xlClassId As String = "Excel.Application"
    ''' <summary>
    ''' Shared, so one list serves every instance of the form.
    ''' </summary>
    Private Shared Rows As List(Of String) = New List(Of String)

    ''' <summary>
    ''' These defaults are shared, so a change made through one form is seen by every other
    ''' instance.
    ''' </summary>
    Public Shared N0 As String = "C1"
    Public Shared B0 As Double = 400
    Public Shared L0 As Double = 200
    Public Shared H0 As Double = 400
    Public Shared Bt0 As Double = 200

    Public Sub New()
        InitializeComponent()
    End Sub

    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base cleanup still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
