' Three AutoCAD commands share settings held in SYS_Work_Log_LT and a cancel flag, SYS_GET_OUT_LT,
' which is checked after each prompt. VELANHTO1 loads the settings and shows a palette that is
' built once and kept in the shared field. VLTOV1 picks two points and draws with the stored
' sizes, saving the settings on every way out. TKLANHTO1 selects objects in a window, fills the
' element arrays, builds statistics, then draws a table, a section beside it and labels on the
' plan.
Imports System.Math
Public Class myCommandLT

    ''' <summary>
    ''' Stays Nothing until VELANHTO1 first runs, so VLTOV1 can tell from it whether the palette has
    ''' been shown.
    ''' </summary>
    Friend Shared ps As Autodesk.AutoCAD.Windows.PaletteSet = Nothing

    <Autodesk.AutoCAD.Runtime.CommandMethod("VELANHTO1")> _
    Public Sub KCS_LAT_VE_LANHTO()
        '------------------------------------------------------+
        '                   Đọc file cấu hình của dự án        |
        Work_Log_Load_LT()
        '------------------------------------------------------+
        '                           Setup to Palette           |
        If IsNothing(ps) Then
            ps = New Autodesk.AutoCAD.Windows.PaletteSet("LAT")
            ps.Add("LAT", myPalette_LT)
        End If
        '------------------------------------------------------+
        ps.Visible = True
        '------------------------------------------------------+
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Thanks for using!  Trần Minh Khoa")
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("VLTOV1")> _
    Public Sub KCS_LAT_VE_LANHTO_Ex()
        '------------------------------------------------------+
        '                   Đọc file cấu hình của dự án        |
        ' Once VELANHTO1 has shown the palette, its values are the settings (read and saved).
        If ps Is Nothing Then Work_Log_Load_LT() Else Work_Log_Save_LT()
        '------------------------------------------------------+
        '                           Khoi tao doi tuong           |
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        '------------------------------------------------------+
        '                           Lấy toạ độ P1                |
        Dim p1 As New Autodesk.AutoCAD.Geometry.Point3d
        Dim p2 As New Autodesk.AutoCAD.Geometry.Point3d
        p1 = molDraw_ORGLT.Get_Point_LT("Chọn điểm thứ nhất")
        ' A set flag skips the drawing but still jumps to the save step, so the settings are
        ' written even when the command stops early.
        If SYS_GET_OUT_LT Then GoTo Ghi_Cau_Hinh
        '------------------------------------------------------+
        '                           Lấy toạ độ P2                |
        p2 = molDraw_ORGLT.Get_Point_LT_with_RLine(p1, vbLf & "Chọn điểm thứ hai")
        If SYS_GET_OUT_LT Then GoTo Ghi_Cau_Hinh
        ' Direction code is 1 when is_Lanhto is true and 2 otherwise; it goes to Draw_LanhTo_LT
        ' together with the B, L1 and T sizes.
        Dim Dung_Huong As Integer = 1
        If Not SYS_Work_Log_LT.is_Lanhto Then Dung_Huong = 2
        '------------------------------------------------------+
        '                           Goi ham ve                   |
        Draw_LanhTo_LT(p1, p2, Dung_Huong, SYS_Work_Log_LT.Kichthuoc_B, SYS_Work_Log_LT.Kichthuoc_L1, SYS_Work_Log_LT.Kichthuoc_T)
        '------------------------------------------------------+
        '                           Ghi cau hinh duan            |
Ghi_Cau_Hinh:
        ' Reached both by falling through after drawing and by either GoTo, so every path ends by
        ' saving.
        Work_Log_Save_LT()
        '------------------------------------------------------+
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("TKLANHTO1")> _
    Public Sub KCS_LAT_THONG_KE_LANHTO_Ex()

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor
        Dim p1 As Autodesk.AutoCAD.Geometry.Point3d
        Dim p2 As Autodesk.AutoCAD.Geometry.Point3d
        ' This local hides the shared palette field, so inside this method ps holds the selection
        ' result.
        Dim ps As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
        Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet
        Dim p_base As Autodesk.AutoCAD.Geometry.Point3d

        ' Cleared at the start so a flag left set by an earlier command does not end this one at
        ' the first check.
        SYS_GET_OUT_LT = False
        '------------------------------------------------------+
        '                           Khoi tao doi tuong           |
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        If SYS_GET_OUT_LT Then GoTo Ket_Thuc
        '------------------------------------------------------+
        '                   Đọc file cấu hình của dự án        |
        Work_Log_Load_LT()
        '------------------------------------------------------+
        '                           Lấy tập các đối tượng        |
        ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Get_Window_LT(p1, p2)
        If SYS_GET_OUT_LT Then GoTo Ket_Thuc
        ps = ed.SelectWindow(p1, p2)
        ss = ps.Value
        ' A missing or empty selection only raises an alert; no arrays are resized and nothing is
        ' drawn.
        If ss Is Nothing OrElse ss.Count = 0 Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
        Else
            ' ReDim takes an upper bound, so each array gets ss.Count + 1 slots; five selected
            ' objects give indices 0 to 5.
            ReDim Data_Element_List(ss.Count)
            ReDim Data_Element_All_List(ss.Count)
            ' The element list must be filled before the statistics are built from it and before
            ' anything is drawn.
            Return_ELement_List_LT(ss)
            '------------------------------------------------------+
            '                           Lay thong ke                 |
            Return_Thong_Ke_List_LT()
            '------------------------------------------------------+
            '                           Ve thong ke                 |
            p_base = molDraw_ORGLT.Get_Point_LT(vbLf & "Chọn điểm đặt bảng thống kê")
            If SYS_GET_OUT_LT Then GoTo Ket_Thuc
            Draw_Thong_Ke_LT(p_base)
            ' The section sits 1500 units to the right at Z 0; a base of (200, 50, 10) puts it at
            ' (1700, 50, 0).
            Draw_Element_Section_LT(New Autodesk.AutoCAD.Geometry.Point3d(p_base.X + 1500, p_base.Y, 0))
            '------------------------------------------------------+
            '                           Ghi nhãn                 |
            Draw_Label_on_Plan_LT()
            '------------------------------------------------------+
        End If
Ket_Thuc:
        ' ed is still Nothing when the command ends before the editor is fetched, for example
        ' after a cancel during setup.
        If ed IsNot Nothing Then ed.WriteMessage(vbLf & "Thanks for using!  Trần Minh Khoa")
    End Sub

    
End Class
