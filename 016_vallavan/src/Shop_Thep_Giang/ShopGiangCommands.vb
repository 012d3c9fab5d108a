' Registers two AutoCAD commands. Each one builds an Active_main form and runs its work only when
' Kiem_Tra_Ban_Quyen99 returns True. Otherwise it shows that form modally and stops. The layer
' command also needs the shared _ShopGiangWPF to exist.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Electrical.AppCode

Namespace Shop_Thep_Giang
Public Class ShopGiangCommands
    Private Shared _tabAdded As Boolean = False
    <CommandMethod("AnalyzerLayerGiang_VALLAVAN", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub AnalyzerLayerGiang_VALLAVAN_cmd()
        Dim form1 As New Active_main()
        Dim ban_quyen As Boolean = form1.Kiem_Tra_Ban_Quyen99()
        If ban_quyen = False Then
            Application.ShowModalDialog(form1)
            Exit Sub
        Else
            ' If _ShopGiangWPF is missing, the command quits without any message, so
            ' AnalyzerLayerGiang never receives Nothing.
            If Shop_Thep_Dam.MyCommands._ShopGiangWPF Is Nothing Then Exit Sub
            ' Tbls.InitContents runs before each analysis.
            Tbls.InitContents()
            AnalyzerLayersGiang.AnalyzerLayerGiang(Shop_Thep_Dam.MyCommands._ShopGiangWPF)
        End If
    End Sub

    <CommandMethod("CutSteelAutoGiang_vallaVan")>
    Public Shared Sub CutSteelAutoGiang_cmd()
        Dim form1 As New Active_main()
        Dim ban_quyen As Boolean = form1.Kiem_Tra_Ban_Quyen99()
        If ban_quyen = False Then
            Application.ShowModalDialog(form1)
            Exit Sub
        Else
            CutSteelAutoGiang.CutPolyline_auto_Giang()
        End If
    End Sub

End Class
End Namespace
