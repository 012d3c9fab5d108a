' Defines an AutoCAD command that asks the user for a point and inserts the BANG_THONG_KE_THEP_MAU
' block there.
Imports Autodesk.AutoCAD.Runtime

Public Class Thong_ke_thep

    <CommandMethod("BTK_VALLAVAN")>
    Public Sub CHENBANGTHONGKE()
        Call Khoi_Tao_sxcad()

        Call ChonDiemChen(Autodesk.AutoCAD.Geometry.Point3d.Origin, pt, {"Chọn điểm đặt bảng thống kê"})
        ' The block is inserted only if SYS_GET_OUT2 is false after the point prompt.
        If SYS_GET_OUT2 Then
            Exit Sub
        End If
        Call Insert_Block1(0, 0, "BANG_THONG_KE_THEP_MAU", pt.X, pt.Y)
    End Sub

End Class
