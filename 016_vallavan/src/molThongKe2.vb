' Works out bar quantities, adjusted lengths, total lengths and weights for schedule rows of
' several shapes, and draws related text and a title block into the active AutoCAD drawing's model
' space. Each Add_TK_TypeN_Ex sums its shape's leg values and passes the sum through
' Hieu_Chinh_Chieu_Dai. It multiplies SL1 by CK_Num for the count, divides length times count by
' 1000, and applies DK squared times 0.006165376 for weight. Types 1, 3, 5 and 8 store the result
' in the Steels list; types 2, 4, 6, 9 and 10 hand it to Add_TK_Ex with a shape code. The drawing
' routines each open, fill and commit their own transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports sxcad.mdl_setup_sxcad
Imports sxcad.molDRAW_DIM2
Imports sxcad.molDRAW_BOX2
Imports sxcad.molDRAW_LINE2
Imports sxcad.molDRAW_ORG2
Imports sxcad.molSYS_VAR2




Partial Module molThongKe2
    Public Const SYS_TK_TITLE_HEIGHT = 350
    Public Const SYS_ID_TK_SYMBOL_01_CK2 = 1
    Public Const SYS_ID_TK_SYMBOL_02_TK2 = 2

    Public TK_Num2 As Integer
    ''' <summary>
    ''' Declared with upper bound 5000, so the array holds indices 0 through 5000.
    ''' </summary>
    Public TK_List2(5000) As Thong_Ke_Info
    ''' <summary>
    ''' The field initializer runs once, when the module is first used, so later changes behind
    ''' Neo_thep_MD() do not reach this cached multiplier.
    ''' </summary>
    Public SYS_TK_Chieu_dai_noi_chong2 As Decimal = Neo_thep_MD()
    ''' <summary>
    ''' Writes two rotated text labels side by side at height Y: CK_Name at Xo + 70 and the count
    ''' CK_Num at Xo + 120.
    ''' </summary>
    Public Sub Add_CK_Name(CK_Name, CK_Num, Xo, Y)
        Dim DOC As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = DOC.Database
        Using TRANS As Transaction = DB.transactionmanager.StartTransaction
            Dim BT As BlockTable
            Dim btr As BlockTableRecord
            BT = TRANS.Getobject(db.BlockTableId, 0)
            btr = TRANS.Getobject(BT(Blocktablerecord.ModelSpace), 1)
            Dim textstyletable As TextStyleTable
            textstyletable = TRANS.Getobject(db.TextStyleTableId, 0)
            Dim Mytext1 As New DBText
            Mytext1.SetDatabaseDefaults()
            ' With TextCenter alignment the AlignmentPoint set below decides where the text lands,
            ' not this Position.
            Mytext1.Position = New Point3d(0, 0, 0)
            ' A rotation of PI / 2 turns the text to read upward, so the 50-unit X gap between the
            ' two labels separates them as vertical columns.
            Mytext1.Rotation = PI / 2
            Mytext1.Height = 25
            Mytext1.TextString = CK_Name
            Mytext1.HorizontalMode = TextHorizontalMode.TextCenter
            Mytext1.AlignmentPoint = New Point3d(Xo + 70, Y, 0)
            Mytext1.Layer = LA_TEXT()
            SET_TEXT_STYLE2(Mytext1, textstyletable(SYS_TS_TextStyleSM2))
            Mytext1.WidthFactor = 0.7
            btr.AppendEntity(Mytext1)
            trans.AddNewlyCreatedDBObject(mytext1, True)

            Dim Mytext2 As New DBText
            Mytext2.SetDatabaseDefaults()
            Mytext2.Position = New Point3d(0, 0, 0)
            Mytext2.Rotation = PI / 2
            Mytext2.Height = 25
            ' Str puts a leading space before non-negative numbers, and Trim removes it, so a
            ' CK_Num of 3 gives "(SL: 3)".
            Mytext2.TextString = "(SL: " + Str(CK_Num).Trim + ")"
            Mytext2.HorizontalMode = TextHorizontalMode.TextCenter
            Mytext2.AlignmentPoint = New Point3d(Xo + 120, Y, 0)
            Mytext2.Layer = LA_TEXT()
            SET_TEXT_STYLE2(Mytext2, textstyletable(SYS_TS_TextStyleSM2))
            Mytext2.WidthFactor = 0.7
            Mytext2.ColorIndex = 7
            btr.AppendEntity(Mytext2)
            trans.AddNewlyCreatedDBObject(mytext2, True)

            ' Without Commit the appended text is rolled back when the Using block disposes the
            ' transaction.
            TRANS.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Lengthens tL by one extra piece of SYS_TK_Chieu_dai_noi_chong2 * tD for each time the length
    ''' runs past an 11700 limit. Callers store the result in an Integer, so the Decimal is rounded
    ''' there.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Dai(tL As Decimal, tD As Decimal)
        ' Short bars with tD under 10 skip the calculation. Any other input is still computed, and
        ' it may also come out unchanged.
        If tL <= 11700 And tD < 10 Then Return tL
        Dim L2 As Decimal = SYS_TK_Chieu_dai_noi_chong2 * tD
        ' Int floors, and Max clamps negative counts to 0. If the multiplier were 40 and tD were
        ' 20, L2 = 800. Then tL = 12000 gives Int(11199 / 10900) = 1 and returns 12800, while tL =
        ' 5000 gives Int(0.385) = 0 and returns 5000.
        Dim Sd_Noi As Decimal = Max(0D, Int((tL - L2 - 1) / (11700 - L2)))
        Dim Chieu_dai_noi As Decimal = L2 * Sd_Noi
        Return tL + Chieu_dai_noi
    End Function
    ''' <summary>
    ''' Maps DK to a step value: up to 6 gives 50, 7 or 8 gives 60, 9 or 10 gives 80, and 11 and
    ''' above gives 100. The ranges are disjoint and cover every integer, so exactly one branch sets
    ''' KHE.
    ''' </summary>
    Public Function Get_M2(DK As Integer) As Integer
        Dim KHE As Integer
        If DK <= 6 Then  '8,10
            KHE = 50
        End If
        If DK = 8 Or DK = 7 Then
            KHE = 60
        End If
        If DK = 10 Or DK = 9 Then
            KHE = 80
        End If
        If DK >= 11 Then
            KHE = 100
        End If
        Return KHE
    End Function
    Public Function Fi_To_Mass(Fi) As Decimal
        ' For example, Fi = 10 gives 100 * 0.006165376 = 0.6165376. The Add_TK methods repeat this
        ' factor inline rather than calling this function.
        Return Fi ^ 2 * 0.006165376
    End Function
    ''' <summary>
    ''' Places one reference to the block definition "TIEUDE.BTKD" in model space at insPoint, on
    ''' the LA_BT() layer. That block definition must already exist in the drawing's block table.
    ''' </summary>
    Public Sub Insert_TK_Title(insPoint As Point3d)
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = Doc.Database
        Dim Block_ref As BlockReference
        Using TRANS As Transaction = DB.transactionmanager.StartTransaction
            Dim bt As BlockTable, btr As BlockTableRecord
            Dim BTR_ID As ObjectId
            bt = TRANS.GetObject(db.BlockTableId, 0)
            btr = TRANS.GetObject(bt(BlockTableRecord.ModelSpace), 1)
            BTR_ID = bt.Item("TIEUDE.BTKD")
            Block_ref = New BlockReference(insPoint, BTR_ID)
            Block_ref.Layer = LA_BT()
            btr.AppendEntity(Block_ref)
            trans.AddNewlyCreatedDBObject(Block_ref, True)
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a "TH.2" entry from the single length L2, with no M allowance added.
    ''' </summary>
    Public Sub Add_TK_Type1_Ex(X, Y, SH, L2, DK, SL1, CK_Num, Steels)
        ' Total pieces are the pieces per unit times the unit count; for example SL1 = 2 and
        ' CK_Num = 3 give SLA = 6.
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L2
        ' Continuing the example, with L2 = 5000, DK = 16 and no extra piece added, L2I stays
        ' 5000.
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        ' That gives 5000 * 6 / 1000 = 30 total length, and a weight of 256 * 0.006165376 * 30 ≈
        ' 47.35.
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal = DK ^ 2 * 0.006165376 * tongchieudai
        Steels.Add(New Mat_Bang_Dam.SteelInfor() With {
            .Block = "TH.2",
            .SH = SH,
            .SL1 = SL1,
            .DK = DK,
            .SLA = SLA,
            .DAI = L2I,
            .TongChieuDai = tongchieudai,
            .TrongLuong = tongtrongluong,
            .TL = tongtrongluong,
            .L2 = L2, 'cm
            .L5 = Mi
            })
    End Sub
    ''' <summary>
    ''' Adds M at both ends of L2 before adjustment, then reports the row to Add_TK_Ex as shape code
    ''' 2, putting M in the twelfth argument.
    ''' </summary>
    Public Sub Add_TK_Type2_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L2 + 2 * M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal
        tongtrongluong = DK ^ 2 * 0.006165376 * tongchieudai
        Add_TK_Ex(X, Y, 2,
                                    SH, Mi, L2, 0, 0, 0, 0, 0, M, 0, 0, 0,
                                    DK, L2I, SL1, SLA, tongchieudai, tongtrongluong)
    End Sub
    ''' <summary>
    ''' Uses the same L2 + 2 * M length as type 2, but stores it in Steels as block "TH.4" and keeps
    ''' M on the entry.
    ''' </summary>
    Public Sub Add_TK_Type3_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num, Steels)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L2 + 2 * M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal = DK ^ 2 * 0.006165376 * tongchieudai
        Steels.Add(New Mat_Bang_Dam.SteelInfor() With {
                   .Block = "TH.4",
                   .SH = SH,
                   .SL1 = SL1,
                   .DK = DK,
                   .SLA = SLA,
                   .DAI = L2I,
                   .TongChieuDai = tongchieudai,
                   .TrongLuong = tongtrongluong,
                   .TL = tongtrongluong,
                   .L2 = L2,
                   .M = M
               })
    End Sub
    ''' <summary>
    ''' Same length rule as type 2, sent to Add_TK_Ex under shape code 4.
    ''' </summary>
    Public Sub Add_TK_Type4_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L2 + 2 * M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal
        tongtrongluong = DK ^ 2 * 0.006165376 * tongchieudai
        Add_TK_Ex(X, Y, 4,
                                    SH, Mi, L2, 0, 0, 0, 0, 0, M, 0, 0, 0,
                                    DK, L2I, SL1, SLA, tongchieudai, tongtrongluong)
    End Sub
    ''' <summary>
    ''' Sums the two legs L1 and L2 and stores the result in Steels as block "TH.6".
    ''' </summary>
    Public Sub Add_TK_Type5_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num, Steels)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal = DK ^ 2 * 0.006165376 * tongchieudai
        Steels.Add(New Mat_Bang_Dam.SteelInfor() With {
               .Block = "TH.6",
               .SH = SH,
               .SL1 = SL1,
               .DK = DK,
               .SLA = SLA,
               .DAI = L2I,
               .TongChieuDai = tongchieudai,
               .TrongLuong = tongtrongluong,
               .TL = tongtrongluong,
               .L1 = L1,
               .L2 = L2,
               .M = Mi
           })
    End Sub
    ''' <summary>
    ''' Adds one M to the two legs and passes L1 and L2 on to Add_TK_Ex under shape code 6.
    ''' </summary>
    Public Sub Add_TK_Type6_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2 + M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal
        tongtrongluong = DK ^ 2 * 0.006165376 * tongchieudai
        Add_TK_Ex(X, Y, 6,
                                    SH, L1, L2, 0, 0, 0, 0, 0, M, 0, 0, 0,
                                    DK, L2I, SL1, SLA, tongchieudai, tongtrongluong)
    End Sub
    ''' <summary>
    ''' Length is both legs plus M at each end, run through the same count, length and weight steps
    ''' as the other types.
    ''' </summary>
    Public Sub Add_TK_Type7_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2 + 2 * M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal = DK ^ 2 * 0.006165376 * tongchieudai
    End Sub
    ''' <summary>
    ''' Sums three legs and stores the result in Steels as block "TH.9", keeping L1, L2 and L3 on
    ''' the entry.
    ''' </summary>
    Public Sub Add_TK_Type8_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num, Steels)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2 + L3
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal = DK ^ 2 * 0.006165376 * tongchieudai
        Steels.Add(New Mat_Bang_Dam.SteelInfor() With {
                    .Block = "TH.9",
                    .SH = SH,
                    .SL1 = SL1,
                    .DK = DK,
                    .SLA = SLA,
                    .DAI = L2I,
                    .TongChieuDai = tongchieudai,
                    .TrongLuong = tongtrongluong,
                    .TL = tongtrongluong,
                    .L1 = L1,
                    .L2 = L2,
                    .L3 = L3,
                    .M = Mi
                })
    End Sub
    ''' <summary>
    ''' Same three-leg sum as type 8, passed to Add_TK_Ex under shape code 9 with the twelfth M
    ''' argument set to 0.
    ''' </summary>
    Public Sub Add_TK_Type9_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2 + L3
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal
        tongtrongluong = DK ^ 2 * 0.006165376 * tongchieudai
        Add_TK_Ex(X, Y, 9,
                                    SH, L1, L2, L3, 0, 0, 0, 0, 0, 0, 0, 0,
                                    DK, L2I, SL1, SLA, tongchieudai, tongtrongluong)
    End Sub
    ''' <summary>
    ''' Adds one M to the three legs, and passes the legs and M to Add_TK_Ex under shape code 10.
    ''' </summary>
    Public Sub Add_TK_Type10_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim Mi As Integer
        Dim L2I As Integer = L1 + L2 + L3 + M
        L2I = Hieu_Chinh_Chieu_Dai(L2I, DK)
        Dim tongchieudai As Decimal = L2I * SLA / 1000
        Dim tongtrongluong As Decimal
        tongtrongluong = DK ^ 2 * 0.006165376 * tongchieudai
        Add_TK_Ex(X, Y, 10, SH, L1, L2, L3, 0, 0, 0, 0, M, 0, 0, 0,
                                    DK, L2I, SL1, SLA, tongchieudai, tongtrongluong)
    End Sub
End Module
