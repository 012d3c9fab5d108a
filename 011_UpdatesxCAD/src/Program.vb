''' <summary>
''' Start of Update.exe: opens the update window.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim app As New Application()
        app.Run(New Frm_UpdateWPF())
    End Sub
End Module
