' Defines AutoCAD commands for the steel-schedule tools. One command lazily builds a palette and
' shows it. The other two drive a schedule form held by the class instance: one opens it modally,
' and the other runs its export step and then its draw handler. Because these two are instance
' commands, AutoCAD supplies the instance, typically one per document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Tao_Thep.TaoThepFrm
Namespace Tao_Thep

''' <summary>
''' Declare vallaVan commands
''' </summary>
''' <remarks></remarks>

Partial Public Class MyCommands
    Public Shared t1palette As BKMPalette
    Public Shared taothepwpf As New TaoThepWPF
    Dim tkthepform As New TaoThepFrm
    ''' <summary>
    ''' Show Palette vallaVan
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("TAOTHEP_VALLAVAN")> _
    Public Shared Sub ShowFGCPaletteSet()
        ' The palette is shared, so it is created on the first call and only made visible again on
        ' later calls.
        If t1palette Is Nothing Then

            t1palette = New BKMPalette
        End If

        t1palette.Visible = True

    End Sub
    ''' <summary>
    ''' Thống kê thép
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("TKTHEP_VALLAVAN")> _
    Public Sub Thongke_Thep()
        EDs.WriteLine("vallaVan | Thống kê thép", "")
        tkthepform.ShowDialog()
    End Sub

    <CommandMethod("XTK_VALLAVAN")> _
    Public Sub Xuat_Thong_ke_thep_da_gan()
        EDs.WriteLine("vallaVan | Thống kê thép", "")
        tkthepform.Xuat_Thong_ke_thep_da_gan()
        ' Passes Nothing for sender and event arguments, so the handler must not depend on them.
        tkthepform.bDraw_Click(Nothing, Nothing)
    End Sub
End Class
End Namespace
