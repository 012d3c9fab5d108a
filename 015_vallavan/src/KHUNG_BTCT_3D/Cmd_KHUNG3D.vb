' The KHUNG3D_SXCAD command runs a check through Active_main, then shows one shared non-modal
' window that is reused between calls.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Namespace KHUNG_BTCT_3D
Public Class Cmd_KHUNG3D
    Private Shared _win As KHUNG_BTCT_3D_WPF = Nothing

    <CommandMethod("KHUNG3D_SXCAD")>
    Public Sub RunKhung3D()

        ' Kiểm tra bản quyền
        Dim daidu2 As New Active_main
        If Not daidu2.Kiem_Tra_Ban_Quyen99() Then
            ' When the check fails, Active_main is shown modally and no window opens.
            Application.ShowModalDialog(daidu2)
            Exit Sub
        End If

        ' A closed window is no longer loaded, so a new one is built.
        If _win Is Nothing OrElse Not _win.IsLoaded Then
            _win = New KHUNG_BTCT_3D_WPF()
        End If

        _win.Show()         ' Non-modal
        _win.Activate()
    End Sub

End Class
End Namespace
