' Registers the VCT_VALLAVAN command, which shows this form as a modal AutoCAD dialog. Its draw
' button calls Khoi_Tao_sxcad, then runs Ve_Thang_Bo only if Kiem_Tra_Ban_Quyen99 doesn't return
' False; otherwise it shows the Active_main form instead.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    <CommandMethod("VCT_VALLAVAN")> Public Sub VeThang()
        Dim frm As New main_thang
        Application.ShowModalDialog(frm)
        ' ShowModalDialog returns only after the form closes, so disposing here happens once the
        ' dialog is finished.
        frm.Dispose()
    End Sub

    Private Sub btnVe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVe.Click
        Khoi_Tao_sxcad()
        Dim active As New Active_main
        If active.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(active)
            ' Returning here skips both the drawing and the closing message.
            Exit Sub
        End If

        Ve_Thang_Bo()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub
End Class
