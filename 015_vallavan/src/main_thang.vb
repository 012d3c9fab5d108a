' Windows Forms form that holds public string settings and a shared list of isometric view command
' strings, and frees its designer components when disposed.
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public KYHIEU As String = "TB"
    Public PATH_FILE_USER_STORE As String = ""
    Public NameVersion As String = ""
    Private Shared iso As Integer = 0
    ''' <summary>
    ''' Shared by every instance of the form; the order is SE, SW, NE, NW, and each entry ends with
    ''' a space.
    ''' </summary>
    Private Shared viewIsos As List(Of String) = New List(Of String) From {
        "_-view _SEiso ",
        "_-view _SWiso ",
        "_-view _NEiso ",
        "_-view _NWiso "
}

    Public Sub New()
        InitializeComponent()
    End Sub

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs inside Finally so the base form still disposes even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
