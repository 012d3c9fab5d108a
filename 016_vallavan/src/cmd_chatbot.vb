Imports Autodesk.AutoCAD.Windows

Partial Public Class cmd_chatbot
    Inherits PaletteSet

    ''' <summary>
    ''' Shared, so it keeps the visibility from the last document close across instances.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The chat palette of CHAT_VALLAVAN: the chat window and the project-quantity chat that the command
    ''' made first, one tab each.
    ''' </summary>
    Public Sub New()
        MyBase.New("Chat VALLAVAN")
        AddVisual("Hỏi đáp", MyCommands_chat._ChatbotWPF)
        AddVisual("Khối lượng", MyCommands_chat._ChatbotKhoiLuongWPF)
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        AddHandler docs.DocumentToBeDestroyed, Sub(s, e) DocumentToBeDestroyed(docs)
    End Sub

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
