' Computes the bar count, cut length and two derived weight totals for slab reinforcement shapes 5
' to 18, then records each result through molThongKe2.Add_TK_Ex. Every routine follows the same
' sequence. It multiplies SL1 by CK_Num to get the count, sums the shape dimensions into a raw
' length, passes that sum through Hieu_Chinh_Chieu_Dai with the diameter DK, and derives both
' totals from the adjusted length. The routines share no state. Apart from the length formula and
' the shape code, the only difference between them is which argument slot carries each dimension.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Security.Cryptography

Partial Module mdlVeSan


    '***************************************************************
    '5. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type5_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        ' Storing the product in an Integer rounds it with banker's rounding, so SL1 = 2.5 and
        ' CK_Num = 3 give 7.5, which is stored as 8.
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3 As Integer
        ' These locals are never assigned, so each one reaches Add_TK_Ex as 0 and only keeps the
        ' positional argument slots filled.
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' The raw length of shape 5 is the sum of its two segments, for example L1 = 1500 and L2 =
        ' 500 give 2000.
        m_Tong_Chieu_Dai = L1 + L2
        ' The value from Hieu_Chinh_Chieu_Dai replaces the raw sum. Both totals below and the
        ' reported length use this adjusted figure, not L1 + L2.
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        ' The product is divided by 1000, so an adjusted length of 2000 with 20 bars gives 2000 *
        ' 20 / 1000 = 40.
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        ' The total grows with the square of DK. With DK = 10 and Tong_KL = 40 it is 100 *
        ' 0.006165376 * 40 = 24.661504, and doubling DK quadruples it.
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' Add_TK_Ex receives 21 positional arguments, and the last six are always DK, adjusted
        ' length, SL1, count, Tong_KL and Tong_KL_Gia_Cuong. The literal 5 in the third slot is
        ' the shape code.
        Call molThongKe2.Add_TK_Ex(X, Y, 5, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '6. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type6_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3 As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' Shape 6 adds M once to the two segments, so L1 = 1000, L2 = 300 and M = 100 give 1400
        ' before adjustment.
        m_Tong_Chieu_Dai = L1 + L2 + M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' The twelfth slot, which holds the unset Neo_Trai for shape 5, carries M here, and the
        ' unset Neo_Trai moves to the thirteenth.
        Call molThongKe2.Add_TK_Ex(X, Y, 6, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Trai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '7. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type7_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3 As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' M counts twice, so L1 = 1000, L2 = 300 and M = 100 give 1500 before adjustment.
        m_Tong_Chieu_Dai = L1 + L2 + 2 * M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' The slot layout matches shape 6, with M in the twelfth position, so only the code 7 and
        ' the length tell the two shapes apart.
        Call molThongKe2.Add_TK_Ex(X, Y, 7, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Trai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '8. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type8_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' Shape 8 is the first in this group to read L3 as an input and sum three segments, for
        ' example 800 + 1200 + 800 = 2800.
        m_Tong_Chieu_Dai = L1 + L2 + L3
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' L3 now carries a real value in the seventh slot instead of the 0 that shapes 5 to 7 pass
        ' there.
        Call molThongKe2.Add_TK_Ex(X, Y, 8, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '9. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type9_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' This formula is the same as shape 8's, so the only difference between the two records is
        ' the code 9 in the third slot.
        m_Tong_Chieu_Dai = L1 + L2 + L3
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        Call molThongKe2.Add_TK_Ex(X, Y, 9, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '10. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type10_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' Shape 10 adds M once to three segments, for example 800 + 1200 + 800 + 100 = 2900.
        m_Tong_Chieu_Dai = L1 + L2 + L3 + M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' M goes in the twelfth slot, followed by the unset Neo_Phai rather than Neo_Trai.
        Call molThongKe2.Add_TK_Ex(X, Y, 10, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '11. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type11_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' Shape 11 counts M twice on top of three segments, for example 800 + 1200 + 800 + 2 * 100
        ' = 3000.
        m_Tong_Chieu_Dai = L1 + L2 + L3 + 2 * M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        Call molThongKe2.Add_TK_Ex(X, Y, 11, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '12. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type12_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3 As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' Only L1 counts once here. L1 = 1000, L2 = 200 and M = 100 give 1000 + 400 + 200 = 1600.
        m_Tong_Chieu_Dai = L1 + 2 * L2 + 2 * M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' L3 is declared but never set, so it passes 0 even though the length uses two doubled
        ' terms.
        Call molThongKe2.Add_TK_Ex(X, Y, 12, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Trai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '13. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type13_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3 As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer
        ' Every term is doubled, so L1 = 1000, L2 = 200 and M = 100 give 2000 + 400 + 200 = 2600.
        m_Tong_Chieu_Dai = 2 * L1 + 2 * L2 + 2 * M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        Call molThongKe2.Add_TK_Ex(X, Y, 13, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Trai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '14. Thép Sàn
    '***************************************************************
    Public Sub Add_TK_Type14_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai As Integer

        ' L3 counts once while L1 and L2 count twice, so L1 = 1000, L2 = 200 and L3 = 500 give
        ' 2000 + 400 + 500 = 2900.
        m_Tong_Chieu_Dai = 2 * L1 + 2 * L2 + L3
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        Call molThongKe2.Add_TK_Ex(X, Y, 14, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, Neo_Phai, So_Thanh_Gia_Cuong_Trai, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '15. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type15_Ex(X, Y, SH, D, M, DK, SL1, CK_Num)
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        ' L1, L2 and L3 are never assigned for this shape, so their three slots pass 0.
        Dim L1, L2, L3 As Integer
        Dim Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Phai As Integer
        Dim So_Thanh_Gia_Cuong_Phai As Integer
        ' Shape 15 uses the product 3.14 * D plus two M lengths, and storing the result in an
        ' Integer rounds it. D = 100 and M = 50 give exactly 414, while D = 105 gives 429.7, which
        ' becomes 430.
        m_Tong_Chieu_Dai = 3.14 * D + 2 * M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' D travels in the fourteenth slot, where other shapes pass So_Thanh_Gia_Cuong_Trai, and M
        ' sits in the twelfth.
        Call molThongKe2.Add_TK_Ex(X, Y, 15, SH, L1, L2, L3, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, M, Neo_Phai, D, So_Thanh_Gia_Cuong_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '16. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type16_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        ' Shapes 16 to 18 use another slot layout, in which the three unset L4, L5 and L6 follow
        ' L3 and pass 0.
        Dim L4, L5, L6, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        ' For shape 16 the raw length is summed in the declaration. It still goes through
        ' Hieu_Chinh_Chieu_Dai on the next line, like every other shape.
        Dim m_Tong_Chieu_Dai As Integer = L1 + L2 + L3
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' After L3 come the zero-valued L4 to L6 and then the five anchorage locals, so DK still
        ' lands in the sixteenth slot and the last six arguments keep their usual order.
        Call molThongKe2.Add_TK_Ex(X, Y, 16, SH, L1, L2, L3, L4, L5, L6, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '17. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type17_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3, L4, L5, L6, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai As Integer
        ' Shape 17 uses the same two-segment sum as shape 5 but records it under code 17 with the
        ' L4 to L6 layout.
        m_Tong_Chieu_Dai = L1 + L2
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        Call molThongKe2.Add_TK_Ex(X, Y, 17, SH, L1, L2, L3, L4, L5, L6, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, Neo_Trai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

    '***************************************************************
    '18. THÉP SÀN
    '***************************************************************
    Public Sub Add_TK_Type18_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)

        Dim m_Tong_So_Thanh As Integer = SL1 * CK_Num
        Dim m_Tong_Chieu_Dai As Integer
        Dim L3, L4, L5, L6, Cam_Neo_Trai, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai As Integer

        ' The raw length is the same as shape 6's, for example 1000 + 300 + 100 = 1400, but the
        ' record uses the other layout.
        m_Tong_Chieu_Dai = L1 + L2 + M
        m_Tong_Chieu_Dai = Hieu_Chinh_Chieu_Dai(m_Tong_Chieu_Dai, DK)
        Dim Tong_KL = m_Tong_Chieu_Dai * m_Tong_So_Thanh / 1000
        Dim Tong_KL_Gia_Cuong As Double = ((DK ^ 2 * 0.006165376) * Tong_KL)

        ' M sits in the twelfth slot between Cam_Neo_Trai and Cam_Neo_Phai. This moves the later
        ' anchorage values one slot right, and Neo_Trai is dropped so that the call still has 21
        ' arguments.
        Call molThongKe2.Add_TK_Ex(X, Y, 18, SH, L1, L2, L3, L4, L5, L6, Cam_Neo_Trai, M, Cam_Neo_Phai, Duoi_Neo_Trai, Duoi_Neo_Phai, DK, m_Tong_Chieu_Dai, SL1, m_Tong_So_Thanh, Tong_KL, Tong_KL_Gia_Cuong)
    End Sub

End Module
