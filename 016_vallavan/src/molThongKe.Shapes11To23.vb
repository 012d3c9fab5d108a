' Each routine turns the dimensions of one bar shape, codes 11 to 23, into one statistics row
' passed to Add_TK_Ex. All follow the same steps. The count SL is SL1 times CK_Num. The shape's
' segment lengths are summed into CD, and CD is passed through Hieu_Chinh_Chieu_Dai with DK. Z is
' CD times SL divided by 1000, and TL is DK squared times a fixed factor times Z. Between SH and
' DK, Add_TK_Ex takes eleven slots: the given lengths fill them from the first, M when present
' takes the eighth, and unassigned Integer locals, which are 0, fill the rest.
Partial Module molThongKe
    ''' <summary>
    ''' Parameters are untyped, so arithmetic on them is late-bound and is narrowed to Integer where
    ''' assigned. For example, L1=200, L2=1000, L3=200 and M=100 give CD=1600 before adjustment.
    ''' With SL1=4 and CK_Num=3, SL=12. If CD stays 1600, Z=19.2, and with DK=10,
    ''' TL=100*0.006165376*19.2=11.83752192.
    ''' </summary>
    Public Sub Add_TK_Type11_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer

        Dim CD As Integer = L1 + L2 + L3 + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        ' Z is computed after the adjustment, so any change Hieu_Chinh_Chieu_Dai makes to CD
        ' carries into both Z and TL. CD*SL is Integer arithmetic and throws OverflowException
        ' past the Int32 range.
        Dim Z As Decimal = CD * SL / 1000
        ' TL grows with the square of DK, so raising DK from 10 to 20 quadruples TL for the same
        ' Z.
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        ' M lands in the eighth slot, after L1 to L3 and four zero slots.
        Add_TK_Ex(X, Y, 11, SH, L1, L2, L3, X1, X2, X3, X4, M, X5, X6, X7, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type12_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer


        ' Unlike type 11, L2 counts twice: L1=1000, L2=150 and M=50 give 1000+300+100=1400 before
        ' adjustment.
        Dim CD As Integer = L1 + (2 * L2) + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 12, SH, L1, L2, X1, X2, X3, X4, X5, M, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type13_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        ' Every input counts twice: L1=500, L2=300 and M=80 give 1000+600+160=1760.
        Dim CD As Integer = (2 * L1) + (2 * L2) + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 13, SH, L1, L2, X1, X2, X3, X4, X5, M, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type14_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        ' This shape has no M; L1 and L2 count twice and L3 once, so 300, 200 and 800 give 1800.
        Dim CD As Integer = (2 * L1) + (2 * L2) + L3
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 14, SH, L1, L2, L3, X1, X2, X3, X4, X5, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type15_Ex(X, Y, SH, D, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer
        Dim X9 As Integer


        ' The Double result is rounded when stored in the Integer CD. For example, D=105 and M=50
        ' give 329.7+100=429.7, which is stored as 430.
        Dim CD As Integer = (3.14 * D) + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)
        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        ' No L values here, so slots one to seven are zero, M is the eighth and D the tenth.
        Add_TK_Ex(X, Y, 15, SH, X1, X2, X3, X4, X5, X6, X7, M, X8, D, X9, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type16_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        ' Same plain sum and slot layout as type 20; the two differ only in the shape code passed
        ' on.
        Dim CD As Integer = L1 + L2 + L3
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 16, SH, L1, L2, L3, X1, X2, X3, X4, X5, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type17_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer
        Dim X9 As Integer

        ' Only two segments and no M, so L1 and L2 take the first two slots and the other nine are
        ' zero.
        Dim CD As Integer = L1 + L2
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)
        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 17, SH, L1, L2, X1, X2, X3, X4, X5, X6, X7, X8, X9, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type18_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        ' M counts once here but twice in type 19, which otherwise has the same formula and slot
        ' layout.
        Dim CD As Integer = L1 + L2 + M
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 18, SH, L1, L2, X1, X2, X3, X4, X5, M, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type19_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        Dim CD As Integer = L1 + L2 + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 19, SH, L1, L2, X1, X2, X3, X4, X5, M, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type20_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer
        Dim X8 As Integer

        Dim CD As Integer = L1 + L2 + L3
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 20, SH, L1, L2, L3, X1, X2, X3, X4, X5, X6, X7, X8, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type21_Ex(X, Y, SH, L1, L2, L3, L4, L5, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num

        Dim X1 As Integer
        Dim X2 As Integer
        Dim X3 As Integer
        Dim X4 As Integer
        Dim X5 As Integer
        Dim X6 As Integer

        ' L3 is the only doubled segment: 100, 400, 250, 400 and 100 give 1500 before adjustment.
        Dim CD As Integer = L1 + L2 + (2 * L3) + L4 + L5
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        ' Five lengths fill slots one to five, which leaves six zero slots, so only X1 to X6 are
        ' declared.
        Add_TK_Ex(X, Y, 21, SH, L1, L2, L3, L4, L5, X1, X2, X3, X4, X5, X6, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type22_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        Dim X6 As Integer
        'M7
        Dim X7 As Integer

        ' Same length formula and slot layout as type 11; only the shape code 22 differs.
        Dim CD As Integer = L1 + L2 + L3 + (2 * M)
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 22, SH, L1, L2, L3, X1, X2, X3, X4, M, X5, X6, X7, DK, CD, SL1, SL, Z, TL)
    End Sub

    Public Sub Add_TK_Type23_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        'M1
        Dim X1 As Integer
        'M2
        Dim X2 As Integer
        'M3
        Dim X3 As Integer
        'M4
        Dim X4 As Integer
        'M5
        Dim X5 As Integer
        'M6
        Dim X6 As Integer
        'M7
        Dim X7 As Integer

        ' Four lengths, each counted once and with no M, fill slots one to four, and seven zeros
        ' follow.
        Dim CD As Integer = L1 + L2 + L3 + L4
        CD = Hieu_Chinh_Chieu_Dai(CD, DK)

        Dim Z As Decimal = CD * SL / 1000
        Dim TL As Decimal = (DK ^ 2) * 0.006165376 * Z
        Add_TK_Ex(X, Y, 23, SH, L1, L2, L3, L4, X1, X2, X3, X4, X5, X6, X7, DK, CD, SL1, SL, Z, TL)
    End Sub

End Module
