' Declares one program-wide Boolean flag, which starts as True.
Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge
    ''' <summary>
    ''' Module fields are shared, so any caller can change it.
    ''' </summary>
    Public CachMoi As Boolean = True
End Module
End Namespace
