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
