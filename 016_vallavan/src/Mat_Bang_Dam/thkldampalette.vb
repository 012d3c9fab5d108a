' Palette set hosting MyCommands.thkldamwpf. It remembers its visibility across document switches:
' visibility is saved before a document is deactivated or destroyed, and restored when a document
' becomes active or current.
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Core

Namespace Mat_Bang_Dam
Public Class THKLDAMPalette
    Inherits PaletteSet
    ''' <summary>
    ''' Shared, so one remembered state covers every document.
    ''' </summary>
    Private Shared wasVisible As Boolean = False
    Sub New()
        MyBase.New("Khối lượng dầm", New Guid("B76C14E4-5676-4F68-80EC-9F3B5D52B0B9"))
        AddVisual("Khối lượng dầm", MyCommands.thkldamwpf)
        AddHandler Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = Not IsNothing(e.Document) AndAlso wasVisible
        AddHandler Application.DocumentManager.DocumentBecameCurrent, Sub(s, e) Visible = wasVisible
        AddHandler Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        Dim dm = Application.DocumentManager
        AddHandler dm.DocumentToBeDestroyed, Sub(s, e)
                                                 wasVisible = Visible
                                                 ' A count of 1 means the last open document is
                                                 ' closing, so the palette is hidden.
                                                 If dm.Count = 1 Then Visible = False
                                             End Sub
    End Sub

End Class
End Namespace
