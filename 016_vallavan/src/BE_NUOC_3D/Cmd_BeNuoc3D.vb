Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Namespace BE_NUOC_3D
Public Class Cmd_BeNuoc3D

    Private Shared _win As BE_NUOC_3D_WPF = Nothing

    ' ── Static state kéo thả thép sàn ─────────────────────────────
    Friend Shared PendingSlabDraw As SlabDrawModule_Be3D.SlabBeType? = Nothing
    Friend Shared PendingSlabBase As SlabSteelData = Nothing
    Friend Shared PendingSlabLid As SlabSteelData = Nothing
    Friend Shared PendingSlabGrid As TankGridSystem = Nothing

    <CommandMethod("VBN_VALLAVAN")>
    Public Sub RunBeNuoc3D()
        ' Singleton: nếu window đã mở thì chỉ đưa lên trước, không tạo mới
        If _win Is Nothing OrElse Not _win.IsLoaded Then
            _win = New BE_NUOC_3D_WPF()
        End If
        _win.Show()
        _win.Activate()
    End Sub

    ' ── Hidden command: vẽ thép sàn đang chờ ──────────────
    <CommandMethod("VE_THEP_BE3D_INT_VALLAVAN")>
    Public Sub VeThepBe3DInternal()
        If Not PendingSlabDraw.HasValue Then Exit Sub
        Dim slabType = PendingSlabDraw.Value
        Dim slabData = If(slabType = SlabDrawModule_Be3D.SlabBeType.Base,
                          PendingSlabBase, PendingSlabLid)
        Dim grid = PendingSlabGrid
        ' Reset state trước khi vẽ để tránh re-entry
        PendingSlabDraw = Nothing
        PendingSlabBase = Nothing
        PendingSlabLid = Nothing
        PendingSlabGrid = Nothing
        If slabData IsNot Nothing AndAlso grid IsNot Nothing Then
            SlabDrawModule_Be3D.VeThepSlab(slabData, grid, slabType)
        End If
    End Sub

End Class
End Namespace
