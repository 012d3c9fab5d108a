''' <summary>
''' Plain settings holder nested inside an outer class: doubles for a height and X/Y offsets,
''' integers for choices and a start number, strings for prefix and suffix.
''' </summary>
Public Class Danh_STT_coc_info
    Public Class sys_Danh_STT_Coc_info
        Public Property txtHeight As Double
        Public Property txtDeltaX As Double
        Public Property txtDeltaY As Double
        Public Property cob_lam_tron As Integer
        Public Property txtPrefix As String
        Public Property txtSuffix As String
        Public Property txtNumStart As Integer
        Public Property cbxSortOption As Integer
    End Class
End Class
