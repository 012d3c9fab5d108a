Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcColor = Autodesk.AutoCAD.Colors.Color

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock
    Public CachMoi_Ring As Boolean = True

    <CommandMethod("THXG1_SXCAD")>
    Sub RaiXaGoChinhSan_Ring()
        ' Passing False makes the shared routine place main beams; True places secondary beams.
        THXG_Ring_Core(False)
    End Sub

    <CommandMethod("THXG21_SXCAD")>
    Sub RaiXaGoPhuSan_Ring()
        ' True selects secondary beams, sharing all placement logic with the main-beam command.
        THXG_Ring_Core(True)
    End Sub

    ''' <summary>Rải xà gồ sàn trên giáo Ringlock: cùng cách rải với giáo nêm, thông số từ palette GIÁO RINGLOCK.</summary>
    Private Sub THXG_Ring_Core(ByVal isPhu As Boolean)
        Mod_Draw_Wedge.RaiXaGoS_Nem_Core(isPhu, True)
    End Sub

End Module
End Namespace
