' Two commands run the continuous steel-cutting flows, each only after the Active_main check
' passes.
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Thep_Dam
    Public Class CutSteelLienTucCommands
        <CommandMethod("CutSteelLienTuc_VALLAVAN", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
        Public Shared Sub CutSteelLienTuc_cmd()
            Dim ac As New Active_main
            ' When the check fails, the Active_main dialog is shown modally and the command stops.
            If Not ac.Kiem_Tra_Ban_Quyen99 Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
                Return
            End If
            CatLienTuc()
        End Sub
        <CommandMethod("CutFSteelLienTuc_VALLAVAN", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
        Public Shared Sub CutFSteelLienTuc_cmd()
            Dim ac As New Active_main
            If Not ac.Kiem_Tra_Ban_Quyen99 Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ac)
                Return
            End If
            ' LienTucMode is set only while CutPolyline_auto runs. The Finally block clears it
            ' even if that call throws, so later commands run in normal mode.
            ResetSHLienTuc()
            LienTucMode = True
            Try
                CatThepSanMdl.CutPolyline_auto(False)
            Finally
                LienTucMode = False
            End Try
        End Sub
    End Class
End Namespace
