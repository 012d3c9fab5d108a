' Reads and writes per-user VB application settings, using this module's namespace as the
' application name unless app is given.
Namespace EtabsGetInforms
Module Regs
    Function [Get](kpath As String, kname As String, def As String, Optional app As String = Nothing) As String
        Return GetSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
    End Function
    Sub [Set](kpath As String, kname As String, def As String, Optional app As String = Nothing)
        SaveSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
    End Sub
End Module
End Namespace
