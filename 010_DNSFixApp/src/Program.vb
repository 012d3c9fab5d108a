' Starts a WPF application on an STA thread, as WPF requires, and runs it with MainWindow as its
' window.
Imports System.Windows

Module Program
    <STAThread>
    Sub Main()
        Dim app As New Application()
        Dim window As New Global.DNSFixApp.DNSFixApp.MainWindow()
        app.Run(window)
    End Sub
End Module
