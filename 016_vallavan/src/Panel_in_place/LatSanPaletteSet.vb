' Keeps the "Lát sàn" palette set's visibility in step with AutoCAD drawings. The constructor
' attaches the WPF control, then hooks document-manager events. Visibility is saved to a shared
' flag when a drawing is deactivated or about to close, and restored when a drawing is activated
' or created.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports acadApp = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Panel_in_place
Public Class LatSanPaletteSet
    Inherits Autodesk.AutoCAD.Windows.PaletteSet

    ''' <summary>
    ''' Shared by every instance and starts False, so activation or creation keeps the palette
    ''' hidden until a visible state has been saved.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The panel of Lat_SXCAD: the LatSanWPF palette, shown again as drawings are switched, created
    ''' and closed.
    ''' </summary>
    Sub New()
        MyBase.New("Lát sàn")
        AddVisual("Lát sàn", MyCommands._LatSanWPF)
        ReactiveUIforModifiedDrawing()
        VisibleIfAnyDocument()
    End Sub


    Private Sub ReactiveUIforModifiedDrawing()
        With acadApp.Application.DocumentManager
            AddHandler .DocumentToBeDeactivated, _
                Sub(ByVal s As Object, ByVal e As acadApp.DocumentCollectionEventArgs) wasVisible = Visible
            AddHandler .DocumentActivated, _
                Sub(ByVal s As Object, ByVal e As acadApp.DocumentCollectionEventArgs) Visible = wasVisible
            AddHandler .DocumentBecameCurrent, _
                Function(ByVal s As Object, ByVal e As acadApp.DocumentCollectionEventArgs) As Boolean
                    If acadApp.Core.Application.DocumentManager?.MdiActiveDocument IsNot Nothing Then

                    End If
                    Return True
                End Function
        End With
    End Sub
    Private Sub VisibleIfAnyDocument()
        With acadApp.Application.DocumentManager
            AddHandler .DocumentCreated, _
                Sub(ByVal s As Object, ByVal e As acadApp.DocumentCollectionEventArgs) Visible = If(Not e.Document Is Nothing, wasVisible, False)
            AddHandler .DocumentToBeDestroyed, _
                Function(ByVal s As Object, ByVal e As acadApp.DocumentCollectionEventArgs) As Boolean
                    wasVisible = Visible
                    ' A count of 1 means the closing drawing is the last one, so the palette
                    ' hides. The wasVisible saved above lets a later new drawing show it again.
                    If .Count = 1 Then
                        Visible = False
                    End If
                    Return True
                End Function
        End With

    End Sub
End Class
End Namespace
