Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports ExcelDataReader
Imports sxcad.Utils
Imports sxcad.Utils.TimeFuncs
Imports sxcad.Utils.Defs
Namespace Tao_Thep
Public Class BKMPalette
    Inherits PaletteSet


    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The rebar palette: TAOTHEP_SXCAD shows tab 0, EDT_SXCAD tab 3, GARNOVO_SXCAD tab 4. EDT_SXCAD makes the palette
    ''' before its views, so a missing view is made here.
    ''' </summary>
    Sub New()
        MyBase.New("Tạo thép")
        If MyCommands._TaoThepWPF Is Nothing Then MyCommands._TaoThepWPF = New TaoThepWPF()
        If MyCommands._TaoKhoiWPF Is Nothing Then MyCommands._TaoKhoiWPF = New TaoKhoiWPF()
        If MyCommands._ChenThepWPF Is Nothing Then MyCommands._ChenThepWPF = New ChenThepWPF()
        If MyCommands._EditThepBlockWPF Is Nothing Then MyCommands._EditThepBlockWPF = New EditThepBlockWPF()
        If MyCommands._GarnovoSxcadWPF Is Nothing Then MyCommands._GarnovoSxcadWPF = New GarnovoSxcadPaletteWPF()
        AddVisual("Tạo thép", MyCommands._TaoThepWPF)
        AddVisual("Tạo khối", MyCommands._TaoKhoiWPF)
        AddVisual("Chèn thép", MyCommands._ChenThepWPF)
        AddVisual("Sửa thép", MyCommands._EditThepBlockWPF)
        AddVisual("Garnovo", MyCommands._GarnovoSxcadWPF)
        AddHandler Core.Application.DocumentManager.DocumentToBeDestroyed, Sub(s, e) DocumentToBeDestroyed(Core.Application.DocumentManager)
    End Sub
    ''' <summary>
    ''' The palette hides only when the closing document is the last one (Count still includes it).
    ''' The previous visibility is kept in wasVisible first.
    ''' </summary>
    Public Function DocumentToBeDestroyed(ByVal docs As DocumentCollection) As Boolean
        ' The active document is being destroyed, will hide the palette
        wasVisible = Visible
        If (docs.Count = 1) Then
            Visible = False
        End If
        Return True
    End Function
End Class
End Namespace
