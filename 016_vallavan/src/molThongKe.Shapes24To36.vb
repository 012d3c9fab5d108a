' Each routine turns the segment dimensions of one numbered bar shape (codes 24 to 36) into one
' statistics row, and all of them follow the same steps. The piece count is SL1 times CK_Num, and
' the shape's segments are summed into a length that is passed with DK through
' Hieu_Chinh_Chieu_Dai. The adjusted length times the count, divided by 1000, gives M, and S is DK
' squared times a fixed factor times M. The results and the raw inputs go to Add_TK_Ex in fixed
' argument slots, with zero in every slot the shape does not use. Parameters are untyped, so the
' arithmetic relies on late-bound conversion.
Partial Module molThongKe
    Public Sub Add_TK_Type24_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M As Decimal, Dai, Nau As Integer
        ' Nau is the total piece count; for example, SL1 = 4 with CK_Num = 10 gives 40.
        Nau = SL1 * CK_Num
        Dai = L1 + L2 + L3 + L4
        ' The adjusted length, not the raw segment sum, feeds both M and the Dai stored in the
        ' row, so any change to the adjustment moves M and S together.
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        ' With an adjusted Dai of 1500 and Nau = 40, M = 1500 * 40 / 1000 = 60, and the quotient
        ' is stored as Decimal.
        M = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M
        ' Slots are positional: the shape code, SH, four L slots, three zeros, then the slots for
        ' M, R, an unused zero and H, and finally DK, Dai, SL1, Nau, M and S.
        Add_TK_Ex(X, Y, 24, SH, L1, L2, L3, L4, 0, 0, 0, 0, 0, 0, 0, DK, Dai, SL1, Nau, M, S)
    End Sub

    Public Sub Add_TK_Type25_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' M counts twice in the length. The local M_ holds the total so that the parameter M can
        ' still be passed unchanged to Add_TK_Ex.
        Dai = L1 + L2 + L3 + L4 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 25, SH, L1, L2, L3, L4, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type26_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        Dai = L1 + L2 + L3 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 26, SH, L1, L2, L3, 0, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type27_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' L1 and L2 each count twice, and L3 once.
        Dai = 2 * L1 + 2 * L2 + L3
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M
        Add_TK_Ex(X, Y, 27, SH, L1, L2, L3, 0, 0, 0, 0, 0, 0, 0, 0, DK, Dai, SL1, Nau, M, S)
    End Sub

    Public Sub Add_TK_Type28_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' With L1 = 300 and M = 50, the sum is 700 before adjustment.
        Dai = 2 * L1 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 28, SH, L1, 0, 0, 0, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type29_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal H, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' L1 counts four times, so L1 = 200 and M = 50 give 900 before adjustment.
        Dai = 4 * L1 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        ' H takes no part in the length and is only recorded, in the slot that follows R and one
        ' zero.
        Add_TK_Ex(X, Y, 29, SH, L1, 0, 0, 0, 0, 0, 0, M, 0, 0, H, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type30_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' The length rule is the same as for type 26, and only the shape code passed on differs.
        Dai = L1 + L2 + L3 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 30, SH, L1, L2, L3, 0, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type31_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        Dai = L1 + L2 + L3 + L4 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 31, SH, L1, L2, L3, L4, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type32_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' The 3.14 * R term makes the sum fractional, and assigning it to the Integer Dai rounds
        ' it. For example, R = 100, L1 = 200, L2 = 300 and M = 50 give 314 + 400 + 600 + 100 =
        ' 1414.
        Dai = 3.14 * R + 2 * L1 + 2 * L2 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 32, SH, L1, L2, 0, 0, 0, 0, 0, M, R, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type33_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' L1, L2 and L3 each count twice, and L4 once.
        Dai = 2 * L1 + 2 * L2 + 2 * L3 + L4
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M
        Add_TK_Ex(X, Y, 33, SH, L1, L2, L3, L4, 0, 0, 0, 0, 0, 0, 0, DK, Dai, SL1, Nau, M, S)
    End Sub

    Public Sub Add_TK_Type34_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' L1, L2 and M each count twice, and L3 once.
        Dai = 2 * L1 + 2 * L2 + L3 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 34, SH, L1, L2, L3, 0, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type35_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M_ As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' L1 counts once, while L2 and M each count twice.
        Dai = L1 + 2 * L2 + 2 * M
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M_ = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M_
        Add_TK_Ex(X, Y, 35, SH, L1, L2, 0, 0, 0, 0, 0, M, 0, 0, 0, DK, Dai, SL1, Nau, M_, S)
    End Sub

    Public Sub Add_TK_Type36_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim S, M As Decimal, Dai, Nau As Integer
        Nau = SL1 * CK_Num
        ' The length formula is the same as for type 24, and only the code 36 passed on differs.
        Dai = L1 + L2 + L3 + L4
        Dai = Hieu_Chinh_Chieu_Dai(Dai, DK)
        M = (Dai * Nau) / 1000
        S = DK ^ 2 * 0.006165376 * M
        Add_TK_Ex(X, Y, 36, SH, L1, L2, L3, L4, 0, 0, 0, 0, 0, 0, 0, DK, Dai, SL1, Nau, M, S)
    End Sub

End Module
