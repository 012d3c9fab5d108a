' Registers three editor commands, and each one starts the same way. It calls Kiem_Tra_Ban_Quyen99
' on a new Active_main, and when that returns False it shows that object as a modal dialog and
' stops. The counting command also needs the palette instance held in Shop_Thep_Dam.MyCommands. It
' resets Tbls contents and then passes that palette to AnalyzerBatKy.Execute.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Shop_Thep_BatKy
Public Class ThongKeThepBatKyCommands

    ''' <summary>
    ''' UsePickSet lets the command see objects the user selected before invoking it.
    ''' </summary>
    <CommandMethod("ThongKeThepBatKy_VALLAVAN", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub ThongKeThepBatKy_cmd()
        Dim myActive As New Active_main
        If myActive.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(myActive)
            Exit Sub
        End If

        ' This shared field stays Nothing until the palette is created elsewhere, so the command
        ' stops with a message instead of handing Nothing to Execute.
        Dim _TkThepBatKyWPF As TkThepBatKyWPF = Shop_Thep_Dam.MyCommands._TkThepBatKyWPF
        If _TkThepBatKyWPF Is Nothing Then
            EDs.Princ("TkThepBatKyWPF chưa khởi tạo. Vui lòng mở palette ShopThep trước!", "")
            Exit Sub
        End If
        Tbls.InitContents()
        AnalyzerBatKy.Execute(_TkThepBatKyWPF)
    End Sub

    <CommandMethod("TimThepBatKy_VALLAVAN", CommandFlags.UsePickSet)>
    Public Shared Sub TimThepBatKy_cmd()
        Dim myActive As New Active_main
        If myActive.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(myActive)
            Exit Sub
        End If

        AnalyzerBatKy.TraceSteelFromText()
    End Sub

    <CommandMethod("BoTimThepBatKy_VALLAVAN")>
    Public Shared Sub BoTimThepBatKy_cmd()
        Dim myActive As New Active_main
        If myActive.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(myActive)
            Exit Sub
        End If

        AnalyzerBatKy.ClearTraceLines()
    End Sub

End Class
End Namespace
