' Computes cut length, total length and weight for bar shapes 11 to 22, one routine per shape,
' from segment lengths, the diameter DK and a count. Each routine runs the same steps: multiply
' SL1 by CK_Num into SLA, sum the segments into CD by the shape's own formula, pass CD and DK to
' Hieu_Chinh_Chieu_Dai for the adjusted length CD_N_HC, then derive CL and TL. Shapes 11, 14, 18,
' 19 and 22 pass their results to Add_TK_Ex along with the shape number. The other shapes append a
' Mat_Bang_Dam.SteelInfor to the caller's Steels list, tagged with a block name one higher than
' the shape number. Parameters are untyped, so arithmetic is late bound and results are narrowed
' when assigned to Integer or Decimal.
Partial Module molThongKe2
    Public Sub Add_TK_Type11_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, ByVal M, ByVal DK, SL1, ByVal CK_Num)
        ' SLA is the total piece count; e.g. SL1 = 4 and CK_Num = 2 give 8.
        Dim SLA As Integer = SL1 * CK_Num
        Dim w, v, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        CD = L1 + L2 + L3 + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        ' The / operator divides in floating point, so fractions survive: CD_N_HC = 1600 with SLA
        ' = 8 gives CL = 12.8.
        CL = (CD_N_HC * SLA) / 1000
        ' TL grows with the square of DK: DK = 16 gives 256 × 0.006165376 ≈ 1.5783 per unit of CL,
        ' so CL = 12.8 yields about 20.20.
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' Apart from the computed values, the locals passed here are never assigned, so they
        ' arrive as zero.
        Call Add_TK_Ex(X, Y, 11, SH, L1, L2, L3, C_Noi, C_Buoc, Dem_Soi, CD_N, M, w, v, BuocCut, DK, CD_N_HC, SL1, SLA, CL, TL)
    End Sub

    Public Sub Add_TK_Type12_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        ' L1 counts once, while L2 and M count twice each; e.g. L1 = 800, L2 = 150, M = 75 give CD
        ' = 1250.
        CD = L1 + 2 * L2 + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' L3 is filled from w, which is still zero, since this shape has no third segment.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.13", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = w, .M = M})
    End Sub

    Public Sub Add_TK_Type13_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        ' Every term counts twice, so L1 = 300, L2 = 200, M = 100 give CD = 1200.
        CD = 2 * L1 + 2 * L2 + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.14", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = w, .M = M})
    End Sub

    Public Sub Add_TK_Type14_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, ByVal DK, SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim w, v, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        ' This shape takes no M; L1 and L2 count twice and L3 once.
        CD = 2 * L1 + 2 * L2 + L3
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' The twelfth argument carries M for shapes 11, 18, 19 and 22; here it receives SLACong,
        ' which is zero.
        Call Add_TK_Ex(X, Y, 14, SH, L1, L2, L3, C_Noi, C_Buoc, Dem_Soi, CD_N, SLACong, w, v, BuocCut, DK, CD_N_HC, SL1, SLA, CL, TL)
    End Sub

    Public Sub Add_TK_Type15_Ex(ByVal X, ByVal Y, ByVal SH, ByVal D, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC, SL1_1, SL1_2 As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        ' 3.14 * D is a Double rounded on assignment to the Integer CD: D = 105 and M = 50 give
        ' 329.7 + 100 = 429.7, stored as 430.
        CD = 3.14 * D + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' D is stored in its own field, while L1, L2 and L3 take the zero-valued w, v and BuocCut.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.16", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .D = D, .L1 = w, .L2 = v, .L3 = BuocCut, .M = M})
    End Sub

    Public Sub Add_TK_Type16_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        CD = L1 + L2 + L3
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' M takes BuocCut, which is zero; shape 20 uses the same formula and fields under block
        ' TH.21.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.17", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = L3, .M = BuocCut})
    End Sub

    Public Sub Add_TK_Type17_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w As Integer, v As Integer, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        CD = L1 + L2
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' L3 and M take w and v, both zero, as this shape has only two segments.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.18", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = w, .M = v})
    End Sub

    Public Sub Add_TK_Type18_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, ByVal M, ByVal DK, SL1, ByVal CK_Num)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        ' M counts once here but twice in shape 19; e.g. L1 = 500, L2 = 300, M = 100 give 900 here
        ' and 1000 there.
        CD = L1 + L2 + M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' The seventh argument, L3 for three-segment shapes, receives the zero w.
        Call Add_TK_Ex(X, Y, 18, SH, L1, L2, w, C_Noi, C_Buoc, Dem_Soi, CD_N, M, v, SLACong, BuocCut, DK, CD_N_HC, SL1, SLA, CL, TL)
    End Sub

    Public Sub Add_TK_Type19_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, ByVal M, ByVal DK, SL1, ByVal CK_Num)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        CD = L1 + L2 + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        Call Add_TK_Ex(X, Y, 19, SH, L1, L2, w, C_Noi, C_Buoc, Dem_Soi, CD_N, M, v, SLACong, BuocCut, DK, CD_N_HC, SL1, SLA, CL, TL)
    End Sub

    Public Sub Add_TK_Type20_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        CD = L1 + L2 + L3
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.21", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = L3, .M = BuocCut})
    End Sub

    Public Sub Add_TK_Type21_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, L4, L5, ByVal DK, ByVal SL1, ByVal CK_Num, ByVal Steels)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        ' L3 counts twice, so segments 100, 200, 300, 200, 100 give CD = 1200.
        CD = L1 + L2 + 2 * L3 + L4 + L5
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' This is the only record in the module that fills L4 and L5.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.22", .SH = SH, .SL1 = SL1, .DK = DK, .SLA = SLA, .DAI = CD_N_HC, .TongChieuDai = CL, .TrongLuong = TL, .TL = TL, .L1 = L1, .L2 = L2, .L3 = L3, .L4 = L4, .L5 = L5, .M = BuocCut})
    End Sub

    Public Sub Add_TK_Type22_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, L2, L3, M, ByVal DK, SL1, ByVal CK_Num)
        Dim w, v, SLA, SLACong, BuocCut As Integer
        Dim CD, C_Noi, C_Buoc, Dem_Soi, CD_N, CD_N_HC As Integer, CL, TL As Decimal
        SLA = SL1 * CK_Num
        CD = L1 + L2 + L3 + 2 * M
        CD_N_HC = Hieu_Chinh_Chieu_Dai(CD, DK)
        CL = (CD_N_HC * SLA) / 1000
        TL = ((DK ^ 2) * 0.006165376) * CL
        ' The zero locals fill arguments 8 to 11 and 13 to 15 in a different order from shape 11,
        ' but every one of them is zero, so the call lays out the same values with M in position
        ' 12.
        Call Add_TK_Ex(X, Y, 22, SH, L1, L2, L3, w, v, SLACong, BuocCut, M, C_Noi, C_Buoc, Dem_Soi, DK, CD_N_HC, SL1, SLA, CL, TL)
    End Sub

End Module
