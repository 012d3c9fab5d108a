' Reads and writes string settings through VB GetSetting/SaveSetting, filed under this namespace's
' name unless an application name is given.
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
