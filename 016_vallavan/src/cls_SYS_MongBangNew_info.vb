''' <summary>
''' The strip footing that the Mong_bang_new form fills (mdl_MongBangNew.MBNew) and VEMONGBANG_VALLAVAN draws:
''' the fields of TrucHelper.MongBangNew, with the axis list read from the form's list view.
''' </summary>
Public Class cls_SYS_MongBangNew_info
    Public Property TenCK As String
    Public Property SL As Double
    Public Property MepTrai As Double
    Public Property MepPhai As Double
    Public Property LoaiMCD As Double
    Public Property DamBangMep As Double
    Public Property B As Double
    Public Property B1 As Double
    Public Property H1 As Double
    Public Property H2 As Double
    Public Property HD As Double
    Public Property BD As Double
    Public Property CDCC As Double
    Public Property CDTN As Double
    Public Property CDM As Double
    Public Property Xcc As Double
    Public Property X1cc As Double
    Public Property Ycc As Double
    Public Property HCC As Double
    Public Property Fi1 As Double
    Public Property a1 As Double
    Public Property Fi2 As Double
    Public Property a2 As Double
    Public Property sl3 As Double
    Public Property Fi3 As Double
    Public Property sl4 As Double
    Public Property Fi4 As Double
    Public Property sl5 As Double
    Public Property Fi5 As Double
    Public Property sl6 As Double
    Public Property Fi6 As Double
    Public Property sl7 As Double
    Public Property Fi7 As Double
    Public Property Fi8 As Double
    Public Property a8 As Double
    Public Property FiDai As Double
    Public Property aDai As Double
    Public Property Nhom5 As Double
    Public Property Nhom6 As Double
    Public Property Nhom78 As Double
    Public Property DaiKep As Double
    Public Property TietKiem3 As Double
    Public Property TietKiem4 As Double
    Public Property TietKiem5 As Double
    Public Property TietKiem6 As Double
    Public Property LoaiMCN As Double
    Public Property Loai_DamLatNguoc As Double
    Public Property BoSungGoi As Double
    Public Property BoSungNhip As Double
    Public Property Moc_thep_de As Double
    Public Property Kieu_bo_tri_dai As Double
    Public Property NoiSoLeCC As Double
    Public Property DanhSachListView As List(Of DanhSachInfo)
End Class
