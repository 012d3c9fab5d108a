' Each public routine turns the leg lengths of one numbered shape into summary figures and passes
' them, with that shape code, to Add_TK_Ex. All the routines follow the same order. First SL1
' times CK_Num gives TT_TL. Then the legs are summed into TT_L, and that sum is passed with DK to
' Hieu_Chinh_Chieu_Dai. TL_M is then derived from TT_L and TT_TL, and finally TT_KL from DK and
' TL_M. The routines differ only in which lengths they sum, whether M counts once or twice, and
' the code sent on. In every call, Add_TK_Ex receives eleven values between SH and DK, and any
' positions not filled by a length hold zero Integers.
Partial Module molThongKe2
    Public Sub Add_TK_Type46_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        ' These are declared but never assigned, so each R holds Integer's default of zero; they
        ' only pad the call so that Add_TK_Ex gets eleven values between SH and DK.
        Dim R1, R2, R3, R4, R5, R6, R7, R8 As Integer

        ' The parameters are untyped, so the product is formed late-bound and converted to Integer
        ' on assignment; for example, SL1 = 4 and CK_Num = 10 give TT_TL = 40.
        TT_TL = SL1 * CK_Num

        ' CInt rounds a fractional sum to the nearest whole number, with halves going to the even
        ' neighbour, so 1000 + 200 + 150.5 = 1350.5 becomes 1350.
        TT_L = CInt(L1 + L2 + L3)
        ' The value returned by Hieu_Chinh_Chieu_Dai replaces the raw sum, and that returned value
        ' is what feeds TL_M and is reported as TT_L.
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        ' TT_L * TT_TL is Integer arithmetic, so the product must fit in Integer or an
        ' OverflowException is thrown before the division; with TT_L = 1350 and TT_TL = 40, TL_M =
        ' 54000 / 1000 = 54.
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        ' DK ^ 2 is a Double and the result is converted to Decimal; with DK = 10 and TL_M = 54
        ' this gives 100 * 0.006165376 * 54 = 33.2930304.
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        ' The literal 46 is the shape code passed on; routines 47, 52 and 54 run this identical
        ' calculation and differ only in this code.
        Add_TK_Ex(X, Y, 46, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type47_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7, R8 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 47, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type48_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        ' M is added once to the three legs here, as in routines 53, 55 and 56.
        TT_L = CInt(L1 + L2 + L3 + M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        ' M goes eighth among the eleven values after SH, following zero slots R1 to R4; routines
        ' 50, 51, 53, 55, 56 and 57 put it in the same position.
        Add_TK_Ex(X, Y, 48, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type49_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        ' Four legs are summed with no M, so seven zero slots follow them in the call.
        TT_L = CInt(L1 + L2 + L3 + L4)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 49, SH, L1, L2, L3, L4, R1, R2, R3, R4, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type50_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6 As Integer

        TT_TL = SL1 * CK_Num

        ' Four legs plus M once; routine 51 has the same parameters but counts M twice.
        TT_L = CInt(L1 + L2 + L3 + L4 + M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 50, SH, L1, L2, L3, L4, R1, R2, R3, M, R4, R5, R6, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type51_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6 As Integer

        TT_TL = SL1 * CK_Num

        ' M is counted twice, so four legs of 1000 with M = 100 sum to 4200 before adjustment.
        TT_L = CInt(L1 + L2 + L3 + L4 + 2 * M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 51, SH, L1, L2, L3, L4, R1, R2, R3, M, R4, R5, R6, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type52_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7, R8 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 52, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type53_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3 + M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 53, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type54_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7, R8 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 54, SH, L1, L2, L3, R1, R2, R3, R4, R5, R6, R7, R8, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type55_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3 + M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 55, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type56_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        TT_L = CInt(L1 + L2 + L3 + M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 56, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type57_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7 As Integer

        TT_TL = SL1 * CK_Num

        ' Like routines 53, 55 and 56, except that M is counted twice, so legs of 500, 300 and 200
        ' with M = 50 sum to 1100.
        TT_L = CInt(L1 + L2 + L3 + 2 * M)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 57, SH, L1, L2, L3, R1, R2, R3, R4, M, R5, R6, R7, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

    Public Sub Add_TK_Type58_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim TT_L As Integer
        Dim TT_TL As Integer

        Dim R1, R2, R3, R4, R5, R6, R7, R8, R9 As Integer

        TT_TL = SL1 * CK_Num

        ' Only two legs are summed, so nine zero slots, R1 to R9, follow them in the call.
        TT_L = CInt(L1 + L2)
        TT_L = Hieu_Chinh_Chieu_Dai(TT_L, DK)
        Dim TL_M As Decimal = ((TT_L * TT_TL) / 1000)
        Dim TT_KL As Decimal = DK ^ 2 * 0.006165376 * TL_M

        Add_TK_Ex(X, Y, 58, SH, L1, L2, R1, R2, R3, R4, R5, R6, R7, R8, R9, DK, TT_L, SL1, TT_TL, TL_M, TT_KL)
    End Sub

End Module
