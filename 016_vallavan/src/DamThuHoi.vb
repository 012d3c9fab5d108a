''' <summary>
''' Plain holder with no checks: numeric properties start at 0 and TenCK at Nothing until set, and
''' any value, zero or negative included, is kept as given.
''' </summary>
Public Class DamThuHoi
    Public Property TenCK As String                ' < Tên cấu kiện
    ''' <summary>
    ''' Counts are Double like the lengths, so nothing here limits them to whole numbers.
    ''' </summary>
    Public Property SoLuongCK As Double            ' - Số lượng cấu kiện
    Public Property Hth As Double                  ' < Chiều cao thực của dầm
    Public Property L1 As Double                   ' < Chiều dài L1
    Public Property L2 As Double                   ' < Chiều dài L2
    Public Property Hd As Double                   ' < Chiều cao chân đế
    Public Property Bd As Double                   ' < Chiều rộng, chiều chiều dài chân đế
    Public Property Bc As Double                   ' < Chiều rộng, chiều sâu cổ
    Public Property NorlazoVeThep As Double             ' < Chiều dày lớp bê tông bảo vệ thép
    Public Property SL1 As Double                  ' < Số lượng thép 1
    Public Property DK1 As Double                  ' < Đường kính thép 1
    Public Property SL2 As Double                  ' < Số lượng thép 2
    Public Property DK2 As Double                  ' < Đường kính thép 2
    Public Property DK3 As Double                  ' < Đường kính thép 3
    Public Property a3 As Double                  ' < Chiều dày a3
    Public Property Lnoi As Double              ' < Chiều dài đoạn noi thép ở dầm
    Public Property Lneo As Double                 ' < Chiều dài đoạn neo thép ở dầm
    Public Property cdmai As Double                 ' < Chiều dài mài cổ
End Class
