' Each routine turns the segment lengths and bar count of one numbered shape type, 45 through 57,
' into a statistics row passed to molThongKe2.Add_TK_Ex. Every routine follows the same four
' steps: sum the segments into a total length, pass that total with DK through
' Hieu_Chinh_Chieu_Dai, multiply SL1 by CK_Num for the total count, then derive Kl_1_kl and
' Kl_Qd_1_kl from the adjusted length. The routines differ only in which segments enter the sum
' and in the type number sent. Parameters left out of a routine's signature are declared as local
' Integers and reach Add_TK_Ex as zero, so its argument order stays the same for all types.
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module mdlVeSan
    ''' <summary>
    ''' Type 45 is the only routine here that takes L4 to L7 as parameters, and it counts L4 and L5
    ''' twice in the length.
    ''' </summary>
    Sub Add_TK_Type45_Ex(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, DK, SL1, CK_Num)

        ' M through M3 are never assigned in this routine, so Add_TK_Ex receives them as Integer
        ' zero.
        Dim M, M1, M2, M3 As Integer
        ' Total count is the per-unit quantity times CK_Num, e.g. SL1 = 4 and CK_Num = 3 give 12.
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        ' Example: L1..L7 = 100, 200, 300, 50, 40, 20, 10 give 100 + 200 + 300 + 100 + 80 + 20 +
        ' 10 = 810 before adjustment.
        Dim L_1_Tam As Integer = L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7
        '-Hieu chinh chieu dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        ' The / operator yields a Double, so nothing is truncated: an adjusted length of 2500 with
        ' a count of 12 gives 30000 / 1000 = 30.0.
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        ' Scales by the square of DK: DK = 16 and Kl_1_kl = 30 give 256 * 0.006165376 * 30, about
        ' 47.35.
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        ' The literal 45 marks the row's type; the argument order must match Add_TK_Ex, with the
        ' zeroed M values filling their slots.
        molThongKe2.Add_TK_Ex(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Types 46, 47, 52 and 54 share this body and sum only L1 to L3; every other segment slot goes
    ''' out as zero.
    ''' </summary>
    Sub Add_TK_Type46_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3
        '-Hieu chinh chieu dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 46, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    Sub Add_TK_Type47_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3
        '-Hieu chinh chieu dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 47, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Types 48, 53, 55 and 56 add M once to L1 to L3, and M is also passed on with its given
    ''' value, e.g. 300 + 400 + 500 + 100 = 1300 before adjustment.
    ''' </summary>
    Sub Add_TK_Type48_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 48, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Type 49 adds L4 to the three-segment sum and leaves M at zero.
    ''' </summary>
    Sub Add_TK_Type49_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)

        Dim L5, L6, L7, M, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + L4
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 49, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Type 50 sums L1 to L4 and adds M once.
    ''' </summary>
    Sub Add_TK_Type50_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)

        Dim L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + L4 + M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 50, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Type 51 counts M twice: L1..L4 of 100 each with M = 50 give 400 + 100 = 500 before
    ''' adjustment.
    ''' </summary>
    Sub Add_TK_Type51_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)

        Dim L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + L4 + 2 * M
        '-Hieu chinh chieu dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 51, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Same length rule as types 46, 47 and 54; only the type number 52 sent to Add_TK_Ex differs.
    ''' </summary>
    Sub Add_TK_Type52_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 52, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    Sub Add_TK_Type53_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 53, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    Sub Add_TK_Type54_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 54, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    Sub Add_TK_Type55_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 55, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    Sub Add_TK_Type56_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        molThongKe2.Add_TK_Ex(X, Y, 56, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub
    ''' <summary>
    ''' Type 57 is the three-segment counterpart of type 51, adding M twice: L1..L3 of 100 each with
    ''' M = 50 give 400.
    ''' </summary>
    Sub Add_TK_Type57_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M1, M2, M3 As Integer
        Dim Sl_1_Khung As Integer = SL1 * CK_Num
        Dim L_1_Tam As Integer = L1 + L2 + L3 + 2 * M
        '-Hieu Chinh Chieu Dai
        L_1_Tam = Hieu_Chinh_Chieu_Dai(L_1_Tam, DK)
        Dim Kl_1_kl As Double = (L_1_Tam * Sl_1_Khung) / 1000
        Dim Kl_Qd_1_kl As Double = DK ^ 2 * 0.006165376 * Kl_1_kl
        ' Given the same inputs, this row differs from a type 53, 55 or 56 row both in its type
        ' number and in its length, which carries the extra M.
        molThongKe2.Add_TK_Ex(X, Y, 57, SH, L1, L2, L3, L4, L5, L6, L7, M, M1, M2, M3, DK, L_1_Tam, SL1, Sl_1_Khung, Kl_1_kl, Kl_Qd_1_kl)

    End Sub

End Module
