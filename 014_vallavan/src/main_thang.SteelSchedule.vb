' Hides this form, has a new TaoThepFrm run its export and draw routines in order, then closes
' this form.
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form
#Region "button event"
    Private Sub btn_thong_ke_thep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_thong_ke_thep.Click
        Me.Hide()
        Dim f As New TaoThepFrm
        Call EDs.WriteLine("sxCAD | Thống kê thép", "")
        Call f.Xuat_Thong_ke_thep_da_gan()
        ' Calls the click handler directly with Nothing arguments, so that handler must not read
        ' sender or e.
        Call f.bDraw_Click(Nothing, Nothing)
        Me.Close()
    End Sub
#End Region
End Class
