' Wraps the VB registry settings store, using this module's namespace as the application name
' unless one is given.
Namespace Ve_Cot
Module Regs
    Public Function [Get](kpath As String, kname As String, def As String, Optional app As String = Nothing) As String
        Return GetSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
    End Function
    Public Sub [Set](kpath As String, kname As String, def As String, Optional app As String = Nothing)
        SaveSetting(If(app, GetType(Regs).Namespace), kpath, kname, def)
    End Sub
End Module
End Namespace
