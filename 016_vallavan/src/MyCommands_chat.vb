' Runs the CHAT_VALLAVAN command. It creates the two WPF chat views and the palette set once,
' keeps them in shared fields for reuse by later calls and other commands, and shows the palette.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class MyCommands_chat

    Public Shared t1palette As cmd_chatbot
    Public Shared _ChatbotWPF As ChatbotWPF
    Public Shared _ChatbotKhoiLuongWPF As ChatbotKhoiLuongWPF
    <CommandMethod("CHAT_VALLAVAN")>
    Public Shared Sub ShowFGCPaletteSet()
        If _ChatbotWPF Is Nothing Then
            _ChatbotWPF = New ChatbotWPF()
        End If
        If _ChatbotKhoiLuongWPF Is Nothing Then
            _ChatbotKhoiLuongWPF = New ChatbotKhoiLuongWPF()
        End If
        ' The palette is built last because its constructor adds both views as tabs, so they must
        ' already exist.
        If t1palette Is Nothing Then
            t1palette = New cmd_chatbot()
        End If
        t1palette.Visible = True

    End Sub


End Class
