' Keeps one shared settings instance, with caoTextMBCoc defaulting to 3.5, and helpers that launch
' a path through the operating-system shell.
Option Strict Off
Imports System.IO

Module mdl_vallavan_chung
    Public sys_DaTa_vallaVan As New sys_DaTa_info_vallaVan

    Public Sub OpenShell(ByVal path As String)
        ' Shell execution lets a document path open in its associated program.
        Process.Start(New ProcessStartInfo(path) With {.UseShellExecute = True})
    End Sub
    Public Sub OpenShell(ByVal path As String, ByVal args As String)
        Process.Start(New ProcessStartInfo(path, args) With {.UseShellExecute = True})
    End Sub

End Module
Public Class sys_DaTa_info_vallaVan
    Sub New()
        caoTextMBCoc = 3.5
    End Sub
    Public Property caoTextMBCoc As Double
End Class
