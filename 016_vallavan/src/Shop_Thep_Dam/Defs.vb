' Holds named layer profiles, each a list of five layer names, plus five functions that each take
' one slot from every profile into a flat list with empty names dropped. The Auto profile is all
' empty strings, so it adds nothing to any of these lists.
Namespace Shop_Thep_Dam
Public Module Defs
    ''' <summary>
    ''' Each profile needs at least five entries, since the Layer functions read slots 0 to 4 by
    ''' index and a shorter list would throw. Slots 2 and 4 usually hold the same name.
    ''' </summary>
    Public LayerProfiles As Dictionary(Of String, List(Of String)) =
        New Dictionary(Of String, List(Of String)) _
        From {
            {"Auto", New List(Of String) From {"", "", "", "", ""}},
            {"vallaVan", New List(Of String) From {"LA.BT", "LA.TC", "LA.TEXT", "LA.KHAC", "LA.TEXT"}},
            {"DBIM", New List(Of String) From {"0-Border", "1-Rebar", "8-Hatch", "9-Dim", "8-Hatch"}},
            {"DCE", New List(Of String) From {"DCE_NorlazoBeTong", "DCE_ThepChu", "DCE_Block", "DCE_Dim", "DCE_Block"}},
            {"Manual", New List(Of String) From {"LA.BT", "LA.TC", "LA.TEXT", "LA.KHAC", "LA.TEXT"}},
            {"Kata", New List(Of String) From {"kata_net thay", "kata_thep chu", "kata_text", "kata_net manh", "kata_text"}},
            {"KCS", New List(Of String) From {"KCS_BORDER", "KCS_STEEL", "KCS_TEXT", "KCS_CHI", "KCS_TEXT_TK"}},
            {"VSC", New List(Of String) From {"VSC-NETTHAY", "VSC-THEPDOC", "VSC-TEXT", "VSC-DIM", "VSC-TEXT"}}
            }
    Public Property Caption As String = "Shop Thep Dam | vallaVan"
    Public Const AppName As String = "VALLAVAN.STD"

    ''' <summary>
    ''' Slot 0 of every profile, with empty names dropped. Duplicates across profiles are kept, so
    ''' "LA.BT" appears twice (vallaVan and Manual).
    ''' </summary>
    Public Function LayerBT() As List(Of String)
        Return LayerProfiles.Values.Select(Function(x) x(0)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
    End Function
    ''' <summary>
    ''' The other four functions follow the same pattern as LayerBT, each reading a different slot.
    ''' </summary>
    Public Function LayerST() As List(Of String)
        Return LayerProfiles.Values.Select(Function(x) x(1)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
    End Function
    Public Function LayerTxts() As List(Of String)
        Return LayerProfiles.Values.Select(Function(x) x(2)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
    End Function
    Public Function LayerGC() As List(Of String)
        Return LayerProfiles.Values.Select(Function(x) x(3)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
    End Function
    Public Function LayerSH() As List(Of String)
        ' Slot 4 differs from slot 2 only for KCS, which gives KCS_TEXT_TK here and KCS_TEXT from
        ' LayerTxts.
        Return LayerProfiles.Values.Select(Function(x) x(4)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
    End Function
End Module
End Namespace
