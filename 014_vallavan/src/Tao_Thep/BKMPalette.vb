Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Namespace Tao_Thep
Public Class BKMPalette
    Inherits PaletteSet
    Shared wasVisible As Boolean = False
    Public Function DocumentToBeDestroyed(docs As DocumentCollection) As Boolean
        ' Saved before the hide below, so it keeps the visibility from before closing.
        wasVisible = Visible
        ''If this was the last document close
        ''Then hide the palette
        If docs.Count = 1 Then Visible = False
        Return True
    End Function

End Class
End Namespace
