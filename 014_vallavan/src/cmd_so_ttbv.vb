' Registers the AutoCAD command TTBV_SXCAD, which opens a new frm_main_so_TTBVv form without
' blocking.
Imports Autodesk.AutoCAD.Runtime
Public Class cmd_so_ttbv
    <CommandMethodAttribute("TTBV_SXCAD")>
    Public Sub DanhSoBanVe()
        Dim ik As frm_main_so_TTBVv = New frm_main_so_TTBVv
        ik.Show()
    End Sub
End Class
