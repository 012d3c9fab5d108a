Imports Autodesk.AutoCAD.ApplicationServices

Namespace Shop_Tuong
Module BanQuyenShop
    '-- Hàm kiểm tra hiệu lực bản quyền chung
    ' Trả về True nếu CÒN giá trị sử dụng
    ' Trả về False nếu bạn cần chuyển sang app Active để gia hạn
    Friend Function CoBanQuyenShop() As Boolean
        Try
            Dim frm_Active As New Active_main()
            If frm_Active.Kiem_Tra_Ban_Quyen99() = False Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_Active)
                ' Still False after the dialog closes, even if activation succeeded; check again.
                Return False
            Else
                Return True
            End If
        Catch
            ' Any exception counts as an invalid licence.
            Return False
        End Try
    End Function

End Module
End Namespace
