' Project constants for the column design tool: storage path, application name and caption.
Namespace Ve_Cot
Module Defs
    Public Const kpath As String = "ByDemands\NT\TKC"
    Public Const AppName As String = "SXCAD.TKC"
    Public Const Caption As String = "Chương trình Thiết kế cột | SXCAD"
End Module
End Namespace
