Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.OleDb
Imports cadCore = Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Module molThongKe
    ''' <summary>
    ''' Type 50 row. The parameters have no declared type, so the sums below use late-bound
    ''' arithmetic. Types 51–63 repeat these steps and differ only in the length sum and the
    ''' argument layout.
    ''' </summary>
    Public Sub Add_TK_Type50_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        ' R1–R6 are never assigned, so they stay 0 and fill the slots of Add_TK_Ex this shape does
        ' not use. ChieuDai and G are Integer: a fractional input is rounded on assignment, and
        ' ChieuDai * G can overflow Integer.
        Dim R1, R2, R3, R4, R5, R6, _
            G, ChieuDai As Integer
        ' Worked numbers: SL1 6 and CK_Num 3 give G 18. ChieuDai 2500 gives 2500 * 18 / 1000 = 45,
        ' and DK 10 gives 100 * 0.006165376 * 45 = 27.744192.
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ' M is added once here. Types 51 and 57 add it twice.
        ChieuDai = L1 + L2 + L3 + L4 + M
        ' The adjustment for DK runs on the full sum, M included. The adjusted value is the one
        ' passed to Add_TK_Ex and used for the totals.
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 50, SH, L1, L2, L3, L4, R1, R2, R3, M, R4, R5, R6, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 51 is the same as type 50 except that M is counted twice.
    ''' </summary>
    Public Sub Add_TK_Type51_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ' Example: L1..L4 of 100 each and M 50 give 500 before adjustment.
        ChieuDai = L1 + L2 + L3 + L4 + 2 * M
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 51, SH, L1, L2, L3, L4, R1, R2, R3, M, R4, R5, R6, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 52 takes no M. The local M stays 0 and still fills the M slot of Add_TK_Ex, placed
    ''' after R6.
    ''' </summary>
    Public Sub Add_TK_Type52_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, M, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 52, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, M, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 53 has three segments plus one M. Here M sits in the call after R4, not after R3 as in
    ''' types 50 and 51.
    ''' </summary>
    Public Sub Add_TK_Type53_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3 + M
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 53, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 54 uses the same sum and argument layout as type 52.
    ''' </summary>
    Public Sub Add_TK_Type54_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, M, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 54, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, M, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 55 uses the same sum and argument layout as type 53.
    ''' </summary>
    Public Sub Add_TK_Type55_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3 + M
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 55, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 56 uses the same sum and argument layout as type 53.
    ''' </summary>
    Public Sub Add_TK_Type56_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3 + M
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 56, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Type 57 has three segments plus M counted twice. The argument layout is the same as type 53.
    ''' </summary>
    Public Sub Add_TK_Type57_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3 + 2 * M
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 57, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Types 58–60 sum only L1 and L2. Their local M is 0 and goes in the slot after R8.
    ''' </summary>
    Public Sub Add_TK_Type58_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, M, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 58, SH, L1, L2, R1, R2, R3, R4, R5, R6, R7, R8, M, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    Public Sub Add_TK_Type59_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, M, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 59, SH, L1, L2, R1, R2, R3, R4, R5, R6, R7, R8, M, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    Public Sub Add_TK_Type60_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, M, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 60, SH, L1, L2, R1, R2, R3, R4, R5, R6, R7, R8, M, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    ''' <summary>
    ''' Types 61–63 take no M. All eight R slots are 0, and the slot after L3 is R1.
    ''' </summary>
    Public Sub Add_TK_Type61_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 61, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    Public Sub Add_TK_Type62_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 62, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
    Public Sub Add_TK_Type63_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R1, R2, R3, R4, R5, R6, R7, R8, _
            G, ChieuDai As Integer
        Dim ThanhTien_1Ck, ThanhTien_A_Ba, CanNang_1Ck, CanNang_A_Ba As Decimal

        'Chuẩn bị
        'Sl1ck và Chiều dài 1 đoạn cốt
        G = SL1 * CK_Num
        ChieuDai = L1 + L2 + L3
        ChieuDai = Hieu_Chinh_Chieu_Dai(ChieuDai, DK)
        'thành tiền và khối lượng 1 cốt
        ThanhTien_1Ck = ((ChieuDai * G) / 1000)
        'Công thức tính Khối lượng
        CanNang_1Ck = (DK ^ 2) * 0.006165376 * ThanhTien_1Ck
        'tổng khối lượng và thành tiền
        Add_TK_Ex(X, Y, 63, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, ChieuDai, SL1, G, ThanhTien_1Ck, CanNang_1Ck)
    End Sub
End Module
