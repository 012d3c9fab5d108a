' Builds material-takeoff rows for bent steel bar shapes 23 to 33. Each routine follows the same
' steps: the bar count is SL1 times CK_Num, the piece length is the sum of the shape's segments,
' and Hieu_Chinh_Chieu_Dai adjusts that length. The routine then works out total length and weight
' from the adjusted length. Depending on the shape, the result goes to Add_TK_Ex (tagged with the
' shape number), is appended to the Steels list as a Mat_Bang_Dam.SteelInfor with a block name, or
' both. Parameters are untyped, so every argument is late-bound and converted on assignment.
Imports System.Math
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Module molThongKe2
    ''' <summary>
    ''' Only appends to Steels, under block "TH.24", and does not call Add_TK_Ex. Uion is never
    ''' assigned, so the record's M is 0.
    ''' </summary>
    Public Sub Add_TK_Type23_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num, Steels)
        'L1+L2+L3+L4-40
        Dim Uion As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        ' SLA is an Integer, so a fractional product is rounded when stored. For example, SL1 = 2
        ' and CK_Num = 5 give SLA = 10.
        SLA = SL1 * CK_Num


        DAI = L1 + L2 + L3 + L4

        ' DAI is an Integer, so whatever Hieu_Chinh_Chieu_Dai returns is rounded to a whole number
        ' when it is stored back.
        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        ' DAI * SLA multiplies two Integers, so the product must stay within Integer range before
        ' the division by 1000. For example, DAI = 1500 and SLA = 10 give TONGCHIEUDAI = 15.
        TONGCHIEUDAI = DAI * SLA / 1000

        ' Weight grows with the square of DK times the total length, so doubling DK quadruples
        ' TRONGLUONG.
        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI


        ' TrongLuong and TL receive the same weight value.
        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.24",
            .SH = SH,
            .SL1 = SL1,
            .DK = DK,
            .SLA = SLA,
            .DAI = DAI,
            .TongChieuDai = TONGCHIEUDAI,
            .TrongLuong = TRONGLUONG,
                .TL = TRONGLUONG,
        .L1 = L1,
        .L2 = L2,
        .L3 = L3,
        .L4 = L4,
            .M = Uion
        })

    End Sub

    ''' <summary>
    ''' Shape 24 reports twice: it sends a row to Add_TK_Ex tagged 24 and also appends a Steels
    ''' record under block "TH.25".
    ''' </summary>
    Public Sub Add_TK_Type24_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num, Steels)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = L1 + L2 + L3 + L4

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        ' Across these calls the twelfth argument carries M. Segment slots a shape lacks are
        ' filled with unassigned Integer locals, which are 0. Here that slot gets Ubb, so it is 0.
        Add_TK_Ex(X, Y, 24, SH, L1, L2, L3, L4, Uion, Utrai, Uaa, Ubb, Ucc, Udd, Uhh, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)

        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.25",
            .SH = SH,
            .SL1 = SL1,
            .DK = DK,
            .SLA = SLA,
            .DAI = DAI,
            .TongChieuDai = TONGCHIEUDAI,
            .TrongLuong = TRONGLUONG,
                .TL = TRONGLUONG,
        .L1 = L1,
        .L2 = L2,
        .L3 = L3,
        .L4 = L4,
            .M = Ubb
        })
    End Sub

    ''' <summary>
    ''' Shape 25 goes only to Add_TK_Ex and takes no Steels list. M counts twice in the length.
    ''' </summary>
    Public Sub Add_TK_Type25_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        ' For example, L1 to L4 = 100 each and M = 50 give DAI = 500 before adjustment.
        DAI = L1 + L2 + L3 + L4 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 25, SH, L1, L2, L3, L4, Uion, Utrai, Uaa, M, Ubb, Ucc, Udd, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)
    End Sub

    ''' <summary>
    ''' The length before adjustment is L1 + L2 + L3 + 2*M. Only the three segments and M reach
    ''' Add_TK_Ex.
    ''' </summary>
    Public Sub Add_TK_Type26_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        'L1+L2+L3+2*M-40+2*0.08M
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = L1 + L2 + L3 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 26, SH, L1, L2, L3, Uion, Utrai, Uaa, Ubb, M, Ucc, Udd, Uhh, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)
    End Sub

    ''' <summary>
    ''' Only appends to Steels, under block "TH.28". L1 and L2 count twice and L3 once. M is a local
    ''' fixed at 0, so the record's M is 0.
    ''' </summary>
    Public Sub Add_TK_Type27_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num, Steels)
        Dim Uion As Integer, Uaa As Integer, Uab As Integer, Uac As Integer, M As Integer = 0, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = 2 * L1 + 2 * L2 + L3

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.28",
            .SH = SH,
            .SL1 = SL1,
            .DK = DK,
            .SLA = SLA,
            .DAI = DAI,
            .TongChieuDai = TONGCHIEUDAI,
            .TrongLuong = TRONGLUONG,
                .TL = TRONGLUONG,
        .L1 = L1,
        .L2 = L2,
        .L3 = L3,
            .M = M
        })
    End Sub

    ''' <summary>
    ''' The length is two L1 segments plus two M segments. L1 is the only real segment slot, and M
    ''' still sits in the twelfth argument.
    ''' </summary>
    Public Sub Add_TK_Type28_Ex(X, Y, SH, L1, M, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, Uab As Integer, Uac As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = 2 * L1 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 28, SH, L1, Uion, Utrai, Uaa, Ubb, Ucc, Udd, M, Uhh, Uab, Uac, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)
    End Sub

    ''' <summary>
    ''' Only appends to Steels, under block "TH.30". H does not enter the length. The record's L2
    ''' and L3 come from the unassigned Uaa and Ubb, so both are 0.
    ''' </summary>
    Public Sub Add_TK_Type29_Ex(X, Y, SH, L1, M, H, DK, SL1, CK_Num, Steels)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uab As Integer, Uac As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        ' For example, L1 = 300 and M = 50 give DAI = 4*300 + 2*50 = 1300 before adjustment.
        DAI = 4 * L1 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Steels.Add(New Mat_Bang_Dam.SteelInfor With {.Block = "TH.30",
            .SH = SH,
            .SL1 = SL1,
            .DK = DK,
            .SLA = SLA,
            .DAI = DAI,
            .TongChieuDai = TONGCHIEUDAI,
            .TrongLuong = TRONGLUONG,
                .TL = TRONGLUONG,
        .L1 = L1,
        .L2 = Uaa,
        .L3 = Ubb,
            .M = M
        })
    End Sub


    ''' <summary>
    ''' Uses the same length formula as shape 26 but tags the row 30. The slots after M are passed
    ''' in the order Uhh, Ucc, Udd.
    ''' </summary>
    Public Sub Add_TK_Type30_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = L1 + L2 + L3 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 30, SH, L1, L2, L3, Uion, Utrai, Uaa, Ubb, M, Uhh, Ucc, Udd, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)
    End Sub

    ''' <summary>
    ''' Same length formula as shape 25, tagged 31, with M in the twelfth argument.
    ''' </summary>
    Public Sub Add_TK_Type31_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        DAI = L1 + L2 + L3 + L4 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 31, SH, L1, L2, L3, L4,
              Uion, Utrai, Uaa, M, Ubb, Ucc, Udd, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)

    End Sub


    ''' <summary>
    ''' R is passed right after M, in the thirteenth argument.
    ''' </summary>
    Public Sub Add_TK_Type32_Ex(X, Y, SH, L1, L2, M, R, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        ' 3.14 * R makes the expression a Double, which is rounded when stored in the Integer DAI.
        ' For example, R = 100, L1 = 200, L2 = 300 and M = 50 give 314 + 400 + 600 + 100 = 1414.
        DAI = 3.14 * R + 2 * L1 + 2 * L2 + 2 * M

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 32, SH, L1, L2, Uion, Utrai, Uaa, Ubb, Ucc, M, R, Udd, Uhh, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)

    End Sub
    ''' <summary>
    ''' Every slot after L4 is an unassigned local, so Add_TK_Ex receives 0 for M and the other
    ''' extras.
    ''' </summary>
    Public Sub Add_TK_Type33_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim Uion As Integer, Utrai As Integer, Uaa As Integer, Ubb As Integer, Ucc As Integer, Udd As Integer, Uhh As Integer, SLA As Integer = 0, DAI As Integer, TONGCHIEUDAI As Decimal, TRONGLUONG As Decimal

        SLA = SL1 * CK_Num

        ' For example, L1 = 100, L2 = 200, L3 = 300 and L4 = 400 give DAI = 200 + 400 + 600 + 400
        ' = 1600 before adjustment.
        DAI = 2 * L1 + 2 * L2 + 2 * L3 + L4

        DAI = Hieu_Chinh_Chieu_Dai(CDec(DAI), CDec(DK))
        TONGCHIEUDAI = DAI * SLA / 1000

        TRONGLUONG = DK ^ 2 * 0.006165376 * TONGCHIEUDAI

        Add_TK_Ex(X, Y, 33, SH, L1, L2, L3, L4,
              Uion, Utrai, Uaa, Ubb, Ucc, Udd, Uhh, DK, DAI, SL1, SLA, TONGCHIEUDAI, TRONGLUONG)

    End Sub

End Module
