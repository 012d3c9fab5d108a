' Builds bill-of-quantities rows for rebar shape types 34 to 45. Each routine sums its segment
' lengths into a one-bar length, using its own formula. It passes that sum through
' Hieu_Chinh_Chieu_Dai together with the diameter DK, then derives the bar count, the total length
' in metres and the weight. Most routines hand the row to Add_TK_Ex together with their numeric
' shape code. Types 37, 38 and 40 instead append a Mat_Bang_Dam.SteelInfor to the caller's Steels
' collection.
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic

Partial Module molThongKe2
    ''' <summary>
    ''' One-bar length is 2·L1 + 2·L2 + L3 + 2·M; for example L1=300, L2=200, L3=1000, M=50 gives
    ''' 600+400+1000+100 = 2100 before adjustment.
    ''' </summary>
    Public Sub Add_TK_Type34_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        ' The per-member count SL1 times the member count CK_Num gives the total bars. The untyped
        ' parameters are converted on assignment, so fractional values are rounded to Integer.
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = 2 * L1 + 2 * L2 + L3 + 2 * M
        ' Adjust before any totals, because the adjusted length feeds the total length and the
        ' weight, and it is also the DAI value recorded.
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        ' Weight grows with the square of DK; for example DK=10 and 6 m give 100 × 0.006165376 × 6
        ' = 3.6992256.
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        ' Positions five to eleven of Add_TK_Ex carry L1 to L7, the twelfth carries M, and the
        ' sixteenth carries DK. Skipped positions fall back to Add_TK_Ex's optional defaults.
        Add_TK_Ex(X, Y, 34, SH, L1, L2, L3, , , , , M, , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)


    End Sub
    ''' <summary>
    ''' The single middle segment L1 counts once, while L2 and M count on both sides.
    ''' </summary>
    Public Sub Add_TK_Type35_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)

        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = L1 + 2 * L2 + 2 * M
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 35, SH, L1, L2, , , , , , M, , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub
    ''' <summary>
    ''' Plain sum of four segments, with none doubled.
    ''' </summary>
    Public Sub Add_TK_Type36_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)

        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = L1 + L2 + L3 + L4
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 36, SH, L1, L2, L3, L4, , , , , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub

    ''' <summary>
    ''' Produces a SteelInfor labelled "TH.38" in Steels rather than calling Add_TK_Ex, so X and Y
    ''' do not reach the record.
    ''' </summary>
    Public Sub Add_TK_Type37_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num, Steels)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        ' M is never assigned here, so the record always stores 0 for it.
        Dim M As Integer
        Dim DaiMotCay As Integer = 2 * L1 + 2 * L2 + L3
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        ' The same weight is written to both TrongLuong and TL.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                    .Block = "TH.38",
                    .SH = SH,
                    .SL1 = SL1,
                    .DK = DK,
                    .SLA = SoLuong2,
                    .DAI = DaiMotCay,
                    .TongChieuDai = TongChieuDai,
                    .TrongLuong = TrongLuong,
                    .TL = TrongLuong,
                    .L1 = L1,
                    .L2 = L2,
                    .L3 = L3,
                    .M = M
                       }
                       )

    End Sub
    ''' <summary>
    ''' Same flow as the routine above, but the length is a plain three-segment sum and the label is
    ''' "TH.39".
    ''' </summary>
    Public Sub Add_TK_Type38_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num, Steels)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim M As Integer
        Dim DaiMotCay As Integer = L1 + L2 + L3
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                        .Block = "TH.39",
                        .SH = SH,
                        .SL1 = SL1,
                        .DK = DK,
                        .SLA = SoLuong2,
                        .DAI = DaiMotCay,
                        .TongChieuDai = TongChieuDai,
                        .TrongLuong = TrongLuong,
                        .TL = TrongLuong,
                        .L1 = L1,
                        .L2 = L2,
                        .L3 = L3,
                        .M = M
                           }
                           )

    End Sub
    ''' <summary>
    ''' Same length formula as the routine above, but the row goes through Add_TK_Ex with shape code
    ''' 39.
    ''' </summary>
    Public Sub Add_TK_Type39_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = L1 + L2 + L3
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 39, SH, L1, L2, L3, , , , , , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub
    ''' <summary>
    ''' Adds a curved part 3.14·R to doubled L1 and L2, and records R instead of L3, under the label
    ''' "TH.41".
    ''' </summary>
    Public Sub Add_TK_Type40_Ex(X, Y, SH, L1, L2, R, DK, SL1, CK_Num, Steels)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim M As Integer
        ' The Double result is rounded to Integer on assignment; for example R=100, L1=200, L2=50
        ' gives 314 + 400 + 100 = 814.
        Dim DaiMotCay As Integer = 3.14 * R + 2 * L1 + 2 * L2
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                        .Block = "TH.41",
                        .SH = SH,
                        .SL1 = SL1,
                        .DK = DK,
                        .SLA = SoLuong2,
                        .DAI = DaiMotCay,
                        .TongChieuDai = TongChieuDai,
                        .TrongLuong = TrongLuong,
                        .TL = TrongLuong,
                        .L1 = L1,
                        .L2 = L2,
                        .R = R,
                        .M = M
                           }
                           )

    End Sub
    ''' <summary>
    ''' L1 counts twice and L2 once.
    ''' </summary>
    Public Sub Add_TK_Type41_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = 2 * L1 + L2
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 41, SH, L1, L2, , , , , , , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub
    ''' <summary>
    ''' Same formula as type 37, but recorded through Add_TK_Ex with code 42.
    ''' </summary>
    Public Sub Add_TK_Type42_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = 2 * L1 + 2 * L2 + L3
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 42, SH, L1, L2, L3, , , , , , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub
    ''' <summary>
    ''' M is added once and also passed in the M position.
    ''' </summary>
    Public Sub Add_TK_Type43_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)

        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = L1 + L2 + L3 + L4 + M
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 43, SH, L1, L2, L3, L4, , , , M, , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)


    End Sub

    ''' <summary>
    ''' L3 and L4 count twice; the remaining four segments count once.
    ''' </summary>
    Public Sub Add_TK_Type44_Ex(X, Y, SH, L1, L2, L3, L4, L5, L6, DK, SL1, CK_Num)
        Dim SoLuong2 As Integer = SL1 * CK_Num
        Dim DaiMotCay As Integer = L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, , , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub
    Public Sub Add_TK_Type45_Ex(X, Y, SH, L1, L2, L3, L4, L5, L6, L7, DK, SL1, CK_Num)

        Dim SoLuong2 As Integer = SL1 * CK_Num
        ' L4 and L5 count twice; for example all seven segments at 100 give 900.
        Dim DaiMotCay As Integer = L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7
        DaiMotCay = Hieu_Chinh_Chieu_Dai(DaiMotCay, DK)

        'Tính tổng trọng lượng.
        Dim TongChieuDai As Decimal = DaiMotCay * SoLuong2 / 1000
        Dim TrongLuong As Decimal = DK ^ 2 * 0.006165376 * TongChieuDai

        Add_TK_Ex(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, , , , , DK, DaiMotCay, SL1, SoLuong2, TongChieuDai, TrongLuong)

    End Sub

End Module
