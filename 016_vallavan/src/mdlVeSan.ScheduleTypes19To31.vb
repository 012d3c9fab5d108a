' Computes one schedule row for each shape type from 19 to 31 and passes it to
' molThongKe2.Add_TK_Ex, tagged with its type number. Every routine follows the same path. KL is
' SL1 times CK_Num, and a raw length DL is summed from the segment arguments by a formula specific
' to the type. Hieu_Chinh_Chieu_Dai then adjusts DL using DK, and TL and TL1 are derived from DL,
' KL and DK. Local Integers that a type does not use are never assigned, so they reach Add_TK_Ex
' as zero and fill the positions it expects.
Imports sxCAD_NET10.CTHM
Imports sxCAD_NET10.DataGridViewDataTable
Imports System.Runtime.InteropServices
Imports sxCAD_NET10.Session
Imports sxCAD_NET10.sxSTP

Partial Module mdlVeSan
    ''' <summary>
    ''' Type 19 counts M twice, so L1 = 500, L2 = 300 and M = 100 give a DL of 1000 before
    ''' adjustment. The parameters carry no type, so arithmetic on them is resolved at run time.
    ''' </summary>
    Public Sub Add_TK_Type19_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim D2, G2, KB1, KB2, KH1, H1, H2, H3, DL As Integer
        ' KL is an Integer, so the product is converted to a whole number, and a product beyond
        ' the Integer range raises an overflow error.
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + 2 * M
        ' The adjustment must come before TL, because TL and TL1 are both scaled from the adjusted
        ' DL and not from the raw sum. DL is an Integer, so the result is stored as a whole
        ' number.
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        ' The / operator divides in floating point, so DL = 1200 and KL = 6 give TL = 7.2 rather
        ' than 7.
        Dim TL As Double = (DL * KL) / 1000
        ' TL1 grows with the square of DK, so DK = 10 and TL = 7.2 give 100 × 0.006165376 × 7.2 ≈
        ' 4.439.
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        ' The argument order must match what Add_TK_Ex expects for this type number. Here M sits
        ' among the zero placeholders rather than next to the lengths.
        molThongKe2.Add_TK_Ex(X, Y, 19, SH, L1, L2, _
            D2, G2, KB1, KB2, KH1, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type20_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, KB2, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 20, SH, L1, L2, L3, _
             D2, G2, G3, KB1, KB2, H1, H2, H3, _
                DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type21_Ex(X, Y, SH, L1, L2, L3, L4, L5, DK, SL1, CK_Num)
        Dim D2, G2, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        ' L3 is counted twice and the other four segments once each.
        DL = L1 + L2 + 2 * L3 + L4 + L5
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 21, SH, L1, L2, L3, L4, L5, _
             D2, G2, KB1, H1, H2, H3, _
             DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type22_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 22, SH, L1, L2, L3, _
            D2, G2, G3, KB1, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type23_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + L4
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 23, SH, L1, L2, L3, L4, _
             D2, G2, G3, KB1, H1, H2, H3, _
                DK, DL, SL1, KL, TL, TL1)
    End Sub
    ''' <summary>
    ''' Apart from the type number 24, this routine is identical to type 23 in its formula and
    ''' argument layout.
    ''' </summary>
    Public Sub Add_TK_Type24_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + L4
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 24, SH, L1, L2, L3, L4, _
            D2, G2, G3, KB1, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type25_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + L4 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 25, SH, L1, L2, L3, L4, _
            D2, G2, G3, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    ''' <summary>
    ''' Apart from the type number 26, this routine is identical to type 22; type 30 below repeats
    ''' the same layout again.
    ''' </summary>
    Public Sub Add_TK_Type26_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 26, SH, L1, L2, L3, _
            D2, G2, G3, KB1, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type27_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, KB2, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        ' L1 and L2 are both doubled, so L1 = 200, L2 = 300 and L3 = 400 give DL = 1400.
        DL = 2 * L1 + 2 * L2 + L3
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 27, SH, L1, L2, L3, _
            D2, G2, G3, KB1, KB2, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type28_Ex(X, Y, SH, L1, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, KB2, KB3, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        ' Only one length is passed, and both it and M are doubled.
        DL = 2 * L1 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 28, SH, L1, _
            D2, G2, G3, KB1, KB2, KB3, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type29_Ex(X, Y, SH, L1, M, H, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, KB2, KB3, H1, H2, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        ' L1 counts four times, so L1 = 250 and M = 50 give a DL of 1100 before adjustment.
        DL = 4 * L1 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        ' H goes into the position the other types fill with a zero H3. It is therefore the only
        ' nonzero height value that this group passes to Add_TK_Ex.
        molThongKe2.Add_TK_Ex(X, Y, 29, SH, L1, _
            D2, G2, G3, KB1, KB2, KB3, _
            M, H1, H2, H, DK, DL, SL1, KL, TL, TL1)
    End Sub
    Public Sub Add_TK_Type30_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, KB1, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 30, SH, L1, L2, L3, _
            D2, G2, G3, KB1, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
    ''' <summary>
    ''' Apart from the type number 31, this routine uses the same DL formula and argument layout as
    ''' type 25.
    ''' </summary>
    Public Sub Add_TK_Type31_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim D2, G2, G3, H1, H2, H3, DL As Integer
        Dim KL As Integer = SL1 * CK_Num
        DL = L1 + L2 + L3 + L4 + 2 * M
        DL = Hieu_Chinh_Chieu_Dai(DL, DK)
        Dim TL As Double = (DL * KL) / 1000
        Dim TL1 As Double = DK ^ 2 * 0.006165376 * TL
        molThongKe2.Add_TK_Ex(X, Y, 31, SH, L1, L2, L3, L4, _
            D2, G2, G3, M, H1, H2, H3, _
            DK, DL, SL1, KL, TL, TL1)
    End Sub
End Module
