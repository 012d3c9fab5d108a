' Each routine turns the dimensions of one numbered bar shape (37 to 49) and its quantities into
' one schedule entry. It sums that shape's segment lengths into a per-bar length and passes that
' length, with the diameter DK, through Hieu_Chinh_Chieu_Dai. It then scales the result by the bar
' count SL1 * CK_Num, divides by 1000, and derives a mass from DK squared. Finally it hands
' everything to Add_TK_Ex with the shape number. The routines share no state, and each fills the
' eleven dimension slots of Add_TK_Ex with its own values in fixed positions and zeros elsewhere.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Partial Module molThongKe

    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and the arithmetic is resolved at run time
    ''' before each result is stored in an Integer or Decimal.
    ''' </summary>
    Sub Add_TK_Type37_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        ' These locals are never assigned, so they stay 0; R fills every unused dimension slot in
        ' the call below.
        Dim R, L4, L5, M, N As Integer
        ' Total bars is the per-member count times the member count, for example 4 * 3 = 12; an
        ' Integer product too large to fit throws OverflowException.
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (2 * L1 + 2 * L2 + L3)
        ' The summed length is replaced by whatever Hieu_Chinh_Chieu_Dai returns for this
        ' diameter, and every later figure uses the replaced value.
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        ' With a length of 650 and 12 bars, 650 * 12 / 1000 = 7.8; the division yields a Double
        ' that is stored as Decimal.
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        ' With DK = 10 and 7.8 from above, 100 * 0.006165376 * 7.8 gives about 4.809.
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' The order is position, shape number, SH, eleven dimensions, diameter, adjusted length,
        ' SL1, total bars, scaled length, then mass.
        Add_TK_Ex(X, Y, 37, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type38_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' Shapes 38, 39, 46 and 47 all use the plain sum of three segments, so they differ only in
        ' the shape number they pass on.
        Dim TONG_DAI As Integer = (L1 + L2 + L3)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 38, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type39_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (L1 + L2 + L3)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 39, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type40_Ex(X, Y, SH, L1, L2, R, DK, SL1, CK_Num)
        Dim L3, L4, L5, L6, L7, M, N, C As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' The Double sum is converted to Integer with banker's rounding, so R = 55 with L1 = L2 =
        ' 0 gives 172.7, stored as 173.
        Dim TONG_DAI As Integer = (3.14 * R + 2 * L1 + 2 * L2)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' R goes into the ninth dimension slot, and the other ten slots receive zero locals.
        Add_TK_Ex(X, Y, 40, SH, L1, L2, L3, L4, L5, M, N, L6, R, L7, C, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type41_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim L3, R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' Only two dimensions are used, with L1 counted twice, so L1 = 100 and L2 = 300 give 500.
        Dim TONG_DAI As Integer = (2 * L1 + L2)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 41, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type42_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (2 * L1 + 2 * L2 + L3)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 42, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type43_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim L5, N, R As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' M is added to the length like any other segment.
        Dim TONG_DAI As Integer = (L1 + L2 + L3 + L4 + M)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' M is placed in the eighth slot, the same position shape 48 uses for M.
        Add_TK_Ex(X, Y, 43, SH, L1, L2, L3, L4, R, R, R, M, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type44_Ex(X, Y, SH, L1, L2, L3, L4, L5, L6, DK, SL1, CK_Num)
        Dim M, N, R, L7 As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' L3 and L4 count twice, so L1..L6 all equal to 100 give 800.
        Dim TONG_DAI As Integer = (L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, M, N, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type45_Ex(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, DK, SL1, CK_Num)
        Dim M, N, R, C As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        ' L4 and L5 count twice, so with all seven equal to 100 the sum is 900.
        Dim TONG_DAI As Integer = (L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' The seven lengths fill the first seven slots, and M, N, R and C add four zeros.
        Add_TK_Ex(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, M, N, R, C, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type46_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (L1 + L2 + L3)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 46, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type47_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim R, L4, L5, M, N As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (L1 + L2 + L3)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        Add_TK_Ex(X, Y, 47, SH, L1, L2, L3, R, R, R, R, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type48_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim L4, L5, N, R As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (L1 + L2 + L3 + M)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' M takes the eighth slot, while L4, L5 and N are zero.
        Add_TK_Ex(X, Y, 48, SH, L1, L2, L3, L4, L5, N, R, M, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

    Sub Add_TK_Type49_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim M, N, L5, R As Integer
        Dim TONG_SO_THEP As Integer = SL1 * CK_Num
        Dim TONG_DAI As Integer = (L1 + L2 + L3 + L4)
        TONG_DAI = Hieu_Chinh_Chieu_Dai(TONG_DAI, DK)
        Dim TONG_DAI_M As Decimal = TONG_DAI * TONG_SO_THEP / 1000
        Dim TONG_KL As Decimal = DK ^ 2 * 0.006165376 * TONG_DAI_M
        ' The four lengths take the first four slots, and the other seven slots are zero.
        Add_TK_Ex(X, Y, 49, SH, L1, L2, L3, L4, M, N, L5, R, R, R, R, DK, TONG_DAI, SL1, TONG_SO_THEP, TONG_DAI_M, TONG_KL)
    End Sub

End Module
