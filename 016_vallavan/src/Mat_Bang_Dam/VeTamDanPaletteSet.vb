' Palette set that hosts the shared VeTamDanWPF view and keeps the palette's visibility consistent
' when the user switches drawings. Before a document is deactivated, the current visibility is
' saved in a shared flag. When a document is activated, the palette is shown only if there is a
' document and the flag was set. When a document is about to be closed, the saved state is applied
' again.
Imports Autodesk.AutoCAD.ApplicationServices


Imports Autodesk.AutoCAD.Windows

Namespace Mat_Bang_Dam
    Public Class VeTamDanPaletteSet
        Inherits PaletteSet
        ''' <summary>
        ''' Shared by every instance and written only by LostCoreConsole, so it holds the state from
        ''' the last deactivation.
        ''' </summary>
        Private Shared wasVisible As Boolean = False

        ''' <summary>
        ''' The panel of VTD_VALLAVAN: the VeTamDanWPF view, hidden and shown again as drawings are switched.
        ''' </summary>
        Sub New()
            MyBase.New("Vẽ tấm đan")
            ' The view is created once and kept in MyCommands, so any new palette set reuses the
            ' same view.
            If MyCommands._VeTamDanWPF Is Nothing Then MyCommands._VeTamDanWPF = New VeTamDanWPF
            AddVisual("Vẽ tấm đan", MyCommands._VeTamDanWPF)
            ' These handlers stay attached for the life of the palette set and drive the
            ' visibility rules described above.
            AddHandler Core.Application.DocumentManager.DocumentActivated, AddressOf OnDocFocus
            AddHandler Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf CloseDwg
            AddHandler Core.Application.DocumentManager.DocumentToBeDeactivated, AddressOf LostCoreConsole
        End Sub

        ''' <summary>
        ''' Đóng mở
        ''' </summary>
        Private Sub OnDocFocus(
    ByVal s As Object, ByVal e As DocumentCollectionEventArgs
)

            ' If current doc, restore old visiblility.
            Me.Visible =
                Not (e.Document Is Nothing) AndAlso
                wasVisible
        End Sub

        Private Sub CloseDwg(
    ByVal s As Object, ByVal e As DocumentCollectionEventArgs
)
            Me.Visible = wasVisible
        End Sub

        Private Sub LostCoreConsole(
    ByVal s As Object, ByVal e As DocumentCollectionEventArgs
)
            wasVisible = Me.Visible
        End Sub
    End Class
End Namespace
