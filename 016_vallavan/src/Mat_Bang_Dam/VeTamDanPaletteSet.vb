Imports Autodesk.AutoCAD.ApplicationServices


Imports Autodesk.AutoCAD.Windows

Namespace Mat_Bang_Dam
    Public Class VeTamDanPaletteSet
        Inherits PaletteSet
        ''' <summary>
        ''' Shared, so one saved visibility is kept across documents and instances.
        ''' </summary>
        Private Shared wasVisible As Boolean = False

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
            ' Restores the saved visibility.
            Me.Visible = wasVisible
        End Sub

        Private Sub LostCoreConsole(
    ByVal s As Object, ByVal e As DocumentCollectionEventArgs
)
            ' Stored here and restored by the focus and close handlers.
            wasVisible = Me.Visible
        End Sub
    End Class
End Namespace
