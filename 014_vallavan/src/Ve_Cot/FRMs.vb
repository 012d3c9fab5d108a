' Keeps one shared frmMain instance, created once and reused by the command handlers.
Namespace Ve_Cot

    Public Module FRMS

        Public frmMain As New frmMain

    End Module

End Namespace
