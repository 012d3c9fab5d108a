''' <summary>
''' The structural plan (frm_MBKC) tags each slab outline it draws with its quantities as XData
''' under this application name; info_KLMBKC and the quantity table read them back.
''' </summary>
Module mdl_mbkc
    Public Const APP_XDATA_KLMBKC As String = "KLMBKC"
End Module
