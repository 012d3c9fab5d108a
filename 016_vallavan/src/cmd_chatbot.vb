Imports Autodesk.AutoCAD.Windows

Partial Public Class cmd_chatbot
    Inherits PaletteSet

    ''' <summary>
    ''' Shared, so it keeps the visibility from the last document close across instances.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' Always returns True. The palette is hidden only when the closing document is the last one
    ''' open.
    ''' </summary>
    Public Function DocumentToBeDestroyed(ByVal docs As Autodesk.AutoCAD.ApplicationServices.DocumentCollection) As Boolean
        wasVisible = Me.Visible

        ' Make sure that we don't leave any Palettes open when shutting down or
        ' Commands like CONVERTPSTYLES will fail (complains about Palettes being open, even though invisible)
        If docs.Count = 1 Then
            Me.Visible = False
        End If

        Return True
    End Function

End Class
