''' <summary>
''' The kinds of 3D blocks (Khoi3d.SH) that the footing, column, beam, slab and lintel commands draw
''' and that the quantity take-off reads back: one distinct code per kind.
''' </summary>
Public Module mdl_khoi3Ds
    Public Const Khoi3dBeTongLot As String = "BETONGLOT"
    Public Const Khoi3dMongDon As String = "MONGDON"
    Public Const Khoi3dMongBang As String = "MONGBANG"
    Public Const Khoi3dMongCocVuong As String = "MONGCOCVUONG"
    Public Const Khoi3dMongCoc5Canh As String = "MONGCOC5CANH"
    Public Const Khoi3dMongCoc6Canh As String = "MONGCOC6CANH"
    Public Const Khoi3dCoCot As String = "COCOT"
    Public Const Khoi3dCotVuong As String = "COTVUONG"
    Public Const Khoi3dCotTron As String = "COTTRON"
    Public Const Khoi3dGiang As String = "GIANG"
    Public Const Khoi3dDam As String = "DAM"
    Public Const Khoi3dSan As String = "SAN"
    Public Const Khoi3dLanhTo As String = "LANHTO"
    Public Const Khoi3dGach As String = "GACH"
    Public Const Khoi3dDa As String = "DA"
End Module
