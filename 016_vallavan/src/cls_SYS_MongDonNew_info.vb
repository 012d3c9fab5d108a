''' <summary>
''' Holds one row of SYS_MongDonNew. No property checks its value, and unset ones read as 0, TenCK
''' as Nothing and TuyenTinh_MD as False.
''' </summary>
Public Class cls_SYS_MongDonNew_info
#Region "Tên cột bảng SYS_MongDonNew"
    ''' <summary>
    ''' Property names match the table's column names, so renaming one breaks that match.
    ''' </summary>
    Public Property TenCK As String
    ''' <summary>
    ''' Counts such as this, SLfaCX and SLfaX are Double, so a fractional count is kept as given.
    ''' </summary>
    Public Property SLCK As Double
    Public Property LoaiMong As Double
    Public Property Xm As Double
    Public Property Ym As Double
    Public Property Xccot As Double
    Public Property Yccot As Double
    Public Property Xc As Double
    Public Property Yc As Double
    Public Property Hcom As Double
    Public Property Hcm As Double
    Public Property Hdm As Double
    Public Property Xcc As Double
    Public Property ycc As Double
    Public Property X1 As Double
    Public Property Y1 As Double
    Public Property CDN As Double
    Public Property CDTN As Double
    Public Property Giang As Double
    Public Property CDG As Double
    Public Property Hg As Double
    Public Property btl As Double
    Public Property bv As Double
    Public Property HaiLopThep As Double
    Public Property NoiThepSoLe As Double
    Public Property NhaCongNghiep As Double
    Public Property ThepDeCoNeo As Double 'Thép để cổ neo
    Public Property ThepDuoiX As Double 'Thép vai phía dưới dầm x
    Public Property bvc As Double 'bvc đầu cọc
    Public Property MongCuTram As Double 'Móng cừ tràm
    Public Property Lcu As Double 'Chiều dài cừ
    Public Property DKcu As Double 'Đường kính cừ
    Public Property MatdoCu As Double 'Mật độ cừ
    Public Property DayDemCat As Double 'Dày lớp đệm cát
    Public Property MongDemCat As Double 'Móng có đệm cát
    Public Property SLfaCX As Double 'Số lượng phay cắt theo trục X
    Public Property SLfaCY As Double 'Số lượng phay cắt theo trục Y
    Public Property DKfaC As Double 'Đường kính phay cắt
    Public Property DKdai As Double 'Đường kính đài
    Public Property Adai As Double 'Chiều cao đài
    Public Property DKfaX As Double 'Đường kính phay tiếp xúc theo trục X
    Public Property DKfaY As Double 'Đường kính phay tiếp xúc theo trục Y
    Public Property SLfaX As Double 'Số lượng phay tiếp xúc theo trục X
    Public Property SLfaY As Double 'Số lượng phay tiếp xúc theo trục Y
    Public Property V1 As Double
    Public Property V2 As Double
    Public Property V3 As Double
    Public Property V4 As Double
    Public Property btl1 As Double 'bỏ trọng lượng 1 (trong công thức)
    Public Property btl2 As Double 'bỏ trọng lượng 2 (trong công thức)
    Public Property btl3 As Double 'bỏ trọng lượng 3 (trong công thức)
    Public Property btl4 As Double 'bỏ trọng lượng 4 (trong công thức)
    Public Property TuyenTinh_MD As Boolean
#End Region

End Class
