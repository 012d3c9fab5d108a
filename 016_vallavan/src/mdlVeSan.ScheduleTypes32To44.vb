' Builds one row of a reinforcing-bar schedule for each shape code from 32 to 44 and hands it to
' molThongKe2.Add_TK_Ex. Every routine follows the same four steps. It sums the shape's segment
' dimensions into a cut length TP_1 and passes it through Hieu_Chinh_Chieu_Dai with the diameter
' DK. It multiplies SL1 by CK_Num for the bar count ThanhTien, then derives the total length and
' the weight. Because the parameters are untyped, the arithmetic is late-bound on Object values.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.EditorInput

Partial Module mdlVeSan


    ''' <summary>
    ''' Shape 32 counts the R term as 3.14*R plus doubled L1, L2 and M. For example, R=100, L1=200,
    ''' L2=300 and M=50 give 314+400+600+100=1414.
    ''' </summary>
    Public Sub Add_TK_Type32_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ' ThanhTien is the per-unit quantity SL1 times CK_Num, for example 4*3=12. It is stored as
        ' Integer.
        ThanhTien = SL1 * CK_Num

        ' TP_1 is an Integer, so a fractional sum from 3.14*R is rounded when it is assigned here.
        TP_1 = 3.14 * R + 2 * L1 + 2 * L2 + 2 * M
        ' The adjusted length is assigned back to the Integer TP_1, so any fraction that
        ' Hieu_Chinh_Chieu_Dai returns is rounded again. Every later figure uses this adjusted
        ' length, not the raw sum.
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        ' The / operator divides in floating point, so the total keeps its decimals. For example,
        ' 1414*12/1000=16.968.
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        ' The weight scales with the square of DK and with the total length. With DK=10 and a
        ' total length of 16.968, it is 100*0.006165376*16.968, about 10.461.
        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' The literal 32 is the shape code stored in the row, and it must match this routine's
        ' formula.
        Call molThongKe2.Add_TK_Ex(X, Y, 32, SH, L1, L2, T1, T2, T3, T4, T5, M, R, T6, T7, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type33_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 33 doubles L1, L2 and L3 and adds L4 once.
        TP_1 = 2 * L1 + 2 * L2 + 2 * L3 + L4
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' L4 fills the fourth slot, so the zero T variables start at the fifth.
        Call molThongKe2.Add_TK_Ex(X, Y, 33, SH, L1, L2, L3, L4, T1, T2, T3, T4, T5, T6, T7, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)

    End Sub
    Public Sub Add_TK_Type34_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 34 doubles L1, L2 and M and adds L3 once. For example, L1=100, L2=200, L3=300 and
        ' M=50 give 200+400+300+100=1000.
        TP_1 = 2 * L1 + 2 * L2 + L3 + 2 * M
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' M is passed in the eighth slot, after L1 to L3 and four zero fillers, to keep the slot
        ' layout shared with the other shapes.
        Call molThongKe2.Add_TK_Ex(X, Y, 34, SH, L1, L2, L3, T1, T2, T3, T4, M, T5, T6, T7, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)

    End Sub
    Public Sub Add_TK_Type35_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 35 adds L1 once and doubles L2 and M.
        TP_1 = L1 + 2 * L2 + 2 * M
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 35, SH, L1, L2, T1, T2, T3, T4, T5, M, T6, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type36_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 36 is a plain sum of its four dimensions with no doubled segment.
        TP_1 = L1 + L2 + L3 + L4
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 36, SH, L1, L2, L3, L4, T1, T2, T3, T4, T5, T6, T7, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type37_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 37 uses the same length formula as shape 42. Only the code passed to Add_TK_Ex
        ' tells the two apart.
        TP_1 = 2 * L1 + 2 * L2 + L3
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 37, SH, L1, L2, L3, T1, T2, T3, T4, T5, T6, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type38_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shapes 38 and 39 share this simple three-part sum and differ only in the code 38 or 39
        ' stored in the row.
        TP_1 = L1 + L2 + L3
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 38, SH, L1, L2, L3, T1, T2, T3, T4, T5, T6, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)

    End Sub
    Public Sub Add_TK_Type39_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Same sum as shape 38. For example, 150+800+150 gives 1100 before adjustment.
        TP_1 = L1 + L2 + L3
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 39, SH, L1, L2, L3, T1, T2, T3, T4, T5, T6, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type40_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 40 adds 3.14*R to doubled L1 and L2. With R=25 and L1=L2=100 the sum is 478.5,
        ' which becomes 478 when stored in the Integer TP_1, because VB rounds halves to the even
        ' number.
        TP_1 = 3.14 * R + 2 * L1 + 2 * L2
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' Six zero fillers put R in the ninth slot, the same slot shape 32 uses for R.
        Call molThongKe2.Add_TK_Ex(X, Y, 40, SH, L1, L2, T1, T2, T3, T4, T5, T6, R, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type41_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8, T9 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 41 has only two dimensions: L1 counted twice plus L2. Nine zero fillers complete
        ' the slot list.
        TP_1 = 2 * L1 + L2
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 41, SH, L1, L2, T1, T2, T3, T4, T5, T6, T7, T8, T9, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)

    End Sub
    Public Sub Add_TK_Type42_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6, T7, T8 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 42 uses the same formula as shape 37, doubled L1 and L2 plus L3.
        TP_1 = 2 * L1 + 2 * L2 + L3
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        Call molThongKe2.Add_TK_Ex(X, Y, 42, SH, L1, L2, L3, T1, T2, T3, T4, T5, T6, T7, T8, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type43_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5, T6 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 43 sums four straight lengths and M once each, unlike shapes 32, 34 and 35, which
        ' double M.
        TP_1 = L1 + L2 + L3 + L4 + M
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' M is in the eighth slot here too, after L1 to L4 and three zero fillers.
        Call molThongKe2.Add_TK_Ex(X, Y, 43, SH, L1, L2, L3, L4, T1, T2, T3, M, T4, T5, T6, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
    Public Sub Add_TK_Type44_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal DK, ByVal SL1, ByVal CK_Num)
        'Add DK: Duong kinh thep
        'them bien Chieu dai lam tron - Chieu Dai That
        Dim T1, T2, T3, T4, T5 As Integer
        Dim ThanhTien As Integer
        Dim TP_1 As Integer
        Dim TongChieuDai As Double
        Dim KL_Tong As Double

        ThanhTien = SL1 * CK_Num

        ' Shape 44 has six dimensions, with L3 and L4 doubled. For example, L1=L2=L5=L6=100 and
        ' L3=L4=200 give 400+800=1200.
        TP_1 = L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6
        TP_1 = Hieu_Chinh_Chieu_Dai(TP_1, DK)
        TongChieuDai = (TP_1 * ThanhTien) / 1000


        KL_Tong = DK ^ 2 * 0.006165376 * TongChieuDai
        ' The six dimensions plus five zero fillers fill all eleven slots.
        Call molThongKe2.Add_TK_Ex(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, T1, T2, T3, T4, T5, DK, TP_1, SL1, ThanhTien, TongChieuDai, KL_Tong)
    End Sub
End Module
