' Builds a steel bar schedule in AutoCAD model space from the rows held in the module array
' TK_List_LT. Draw_Thong_Ke_LT inserts a title block and then calls Draw_TK_Unit_LT for each
' header row. Draw_TK_Unit_LT reads the bar rows that follow the header and sends each one through
' an Add_TK_Type_LT_n_Ex method to Add_TK_Ex_LT, which inserts one attributed block per bar; it
' then draws the grid lines and totals weight per diameter. Each bar's cut length is its shape
' formula plus lap splices from Hieu_Chinh_Chieu_Dai_LT, and its weight is the diameter squared
' times 0.006165376 times the length. TK_List_LT and TK_Num_LT must be filled before drawing, with
' every header followed directly by its bars. The block and text insertions shown here each open
' their own document lock and transaction.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Members are shared at module level, so every caller works on one TK_List_LT and one TK_Num_LT.
''' Nothing in this module clears them, so their contents persist between calls.
''' </summary>
Module molThongKeLT

    ''' <summary>
    ''' One schedule row. A_Symbol_LT tells element header rows (1) from bar rows (2). The remaining
    ''' fields hold name, shape type, diameter, count and shape dimensions.
    ''' </summary>
    Structure Thong_Ke_Info_LT
        ''' <summary>
        ''' Only the values 1 and 2 are acted on. A row holding any other value starts no unit and
        ''' is not counted as a bar.
        ''' </summary>
        Dim A_Symbol_LT As Integer
        ''' <summary>
        ''' Fixed at 50 characters for VB record file I/O. Names taken from here are trimmed before
        ''' drawing.
        ''' </summary>
        <VBFixedString(50)> Dim B_Name_LT As String
        ''' <summary>
        ''' Shape number. It selects the length formula in Get_TK_TL_LT and the Add_TK_Type_LT_n_Ex
        ''' call in Draw_TK_Unit_LT. Through Add_TK_Ex_LT it also selects the block "TH." followed
        ''' by the number plus one. Types 29, 37 and 40 also take a double-height row.
        ''' </summary>
        Dim C_Type_LT As Integer
        ''' <summary>
        ''' Bar diameter on a bar row. It keys the per-diameter weight totals and decides whether
        ''' laps are added (10 or more). It enters the mass as its square.
        ''' </summary>
        Dim D_Fi_LT As Integer
        ''' <summary>
        ''' On a header row this is the number of identical elements; on a bar row it is the number
        ''' of bars per element. Both the weights and the SLA column multiply the two.
        ''' </summary>
        Dim E_SL_LT As Integer
        ''' <summary>
        ''' L1 to L7 are segment lengths. The Add_TK_Type_LT_n_Ex formula for each shape decides
        ''' which of them count toward the cut length.
        ''' </summary>
        Dim F_L1_LT As Integer
        Dim G_L2_LT As Integer
        Dim H_L3_LT As Integer
        Dim I_L4_LT As Integer
        Dim J_L5_LT As Integer
        Dim K_L6_LT As Integer
        Dim L_L7_LT As Integer
        ''' <summary>
        ''' M is added once or twice to lengths. R and D are multiplied by 3.14 in types 32, 40 and
        ''' 15. H is shown in the row but enters no length formula.
        ''' </summary>
        Dim M_M_LT As Integer
        Dim N_R_LT As Integer
        Dim P_D_LT As Integer
        Dim Q_H_LT As Integer
    End Structure
    ''' <summary>
    ''' These values match the literals 1 and 2 tested against A_Symbol_LT throughout this module.
    ''' </summary>
    Public Const SYS_ID_TK_SYMBOL_CK_LT = 1
    Public Const SYS_ID_TK_SYMBOL_TK_LT = 2

    ''' <summary>
    ''' The title block is 350 high and each bar row is 90 high.
    ''' </summary>
    Public Const SYS_TK_TITLE_HEIGHT_LT = 350
    Public Const SYS_TK_ROW_HEIGHT_LT = 90
    ''' <summary>
    ''' Draw_Thong_Ke_LT and GET_CK_SLTK_LT stop at this index, so rows beyond it are ignored even
    ''' if they hold data. A value of 0 leaves the schedule with only its title.
    ''' </summary>
    Public TK_Num_LT As Integer
    ''' <summary>
    ''' Rows are used from index 1, and TK_Num_LT is the last row filled, so it must not exceed
    ''' 10000. Headers come first and are followed by their bar rows.
    ''' </summary>
    Public TK_List_LT(0 To 10000) As Thong_Ke_Info_LT
    ''' <summary>
    ''' Writes the element name and "(SL: count)" as two vertical texts, 60 and 100 right of Xo,
    ''' centred on Y.
    ''' </summary>
    Public Sub Add_CK_Name_LT(ByVal CK_Name, ByVal CK_Num, ByVal Xo, ByVal Y)
        Dim tt1_so_luong As DBText
        Dim tt_so_luong As DBText
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Locking the active document lets the block table and model space be opened for write.
        ' The Using blocks release both the lock and the transaction, even if a lookup throws.
        Using acLckDoc As DocumentLock = acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord

                ' Model space is opened for write because both texts are appended to it.
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim TextStyleTable1 As TextStyleTable
                TextStyleTable1 = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                Dim acTextStyleTbl1 As TextStyleTable

                acTextStyleTbl1 = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                tt_so_luong = New DBText
                ' SetDatabaseDefaults is called first, so the properties set after it override the
                ' drawing's defaults rather than being overwritten by them.
                tt_so_luong.SetDatabaseDefaults()

                ' Set the text string and its alignment point
                tt_so_luong.Position = New Point3d(0, 0, 0)
                ' A quarter-turn rotation makes both texts read upward in the narrow left column.
                tt_so_luong.Rotation = (Math.PI / 2)

                ' Height 25 with width factor 0.7 is the same text size that Draw_TK_Unit_LT
                ' passes for its weight lines, so the left column matches the rest of the table.
                tt_so_luong.Height = 25
                ' CK_Name is untyped, so CType converts whatever the caller passes.
                ' Draw_TK_Unit_LT passes the trimmed header name.
                tt_so_luong.TextString = CType(CK_Name, String)


                ' With centred alignment, AlignmentPoint rather than Position fixes where the text
                ' goes.
                tt_so_luong.HorizontalMode = TextHorizontalMode.TextCenter
                tt_so_luong.AlignmentPoint = New Point3d(Xo + 60, Y, 0)
                tt_so_luong.Layer = "LA.TEXT"
                ' The text style must exist in the drawing, or the table indexer throws.
                Call SET_TEXT_STYLE_LT(tt_so_luong, TextStyleTable1("S.STEXT"))
                tt_so_luong.WidthFactor = 0.7
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(tt_so_luong)
                acTrans.AddNewlyCreatedDBObject(tt_so_luong, True)

                ' The count is a separate entity so that it can be coloured on its own and placed
                ' 40 units right of the name.
                tt1_so_luong = New DBText
                tt1_so_luong.SetDatabaseDefaults()

                ' Set the text string and its alignment point
                tt1_so_luong.Position = New Point3d(0, 0, 0)
                tt1_so_luong.Rotation = Math.PI / 2

                tt1_so_luong.Height = 25
                ' Str puts a leading space before a non-negative number, and Trim removes it, so 5
                ' prints as "(SL: 5)".
                tt1_so_luong.TextString = "(SL: " + Str(CK_Num).Trim + ")"


                tt1_so_luong.HorizontalMode = TextHorizontalMode.TextCenter
                tt1_so_luong.AlignmentPoint = New Point3d(Xo + 100, Y, 0)
                tt1_so_luong.Layer = "LA.TEXT"
                Call SET_TEXT_STYLE_LT(tt1_so_luong, TextStyleTable1("S.STEXT"))
                tt1_so_luong.WidthFactor = 0.7
                ' ACI colour 3 is green. It sets the count apart from the name.
                tt1_so_luong.ColorIndex = 3
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(tt1_so_luong)
                acTrans.AddNewlyCreatedDBObject(tt1_so_luong, True)
                ' A single commit covers both texts. If anything above throws, neither text is
                ' added.
                acTrans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Lengthens a bar for lap splices. Lengths up to and including 11700, and any diameter under
    ''' 10, are returned unchanged. Longer bars of diameter 10 or more get one lap of
    ''' SYS_Chieu_dai_noi_chong times the diameter for every splice. The result is Double, and
    ''' callers storing it in an Integer round it.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Dai_LT(ByVal tL As Double, ByVal tD As Double)
        ' Both limits are inclusive for the unchanged case. Exactly 11700 passes through, and
        ' diameter 10 is adjusted.
        If tL <= 11700 Or tD < 10 Then
            Hieu_Chinh_Chieu_Dai_LT = tL
            Exit Function
        End If
        ' The lap scales with bar diameter. It must stay below 11700, or the divisor on the next
        ' line is zero or negative.
        Dim Chieu_dai_noi_chong As Double = SYS_Chieu_dai_noi_chong * tD
        ' i is the number of extra splices. Each bar after the first adds 11700 minus one lap of
        ' new length. The -1 keeps an exact fit from counting one splice too many. With a lap of
        ' 400, two bars cover 11700 + 11300 = 23000. So tL = 23000 gives Int(22599 / 11300) = 1
        ' and returns 23400, while tL = 23001 gives Int(22600 / 11300) = 2 and returns 23801.
        Dim i As Double = Int((tL - Chieu_dai_noi_chong - 1) / (11700 - Chieu_dai_noi_chong))
        ' Each extra splice adds one full lap. For any whole-number tL above 11700, i is at least
        ' 1: with a lap of 400, tL = 11701 gives Int(11300 / 11300) = 1.
        Dim delta_L As Double = Chieu_dai_noi_chong * i
        ' With a lap of 400, tL = 30000 gives Int(29599 / 11300) = 2, so 800 is added and 30800 is
        ' returned.
        Hieu_Chinh_Chieu_Dai_LT = tL + delta_L
    End Function
    ''' <summary>
    ''' Every integer falls into exactly one band: up to 6 gives 50, 7–8 gives 60, 9–10 gives 80,
    ''' and 11 or more gives 100.
    ''' </summary>
    Public Function Get_M_LT(ByVal DK As Integer) As Integer
        ' The four tests are separate If blocks, not ElseIf. Their ranges do not overlap, so
        ' exactly one of them assigns and the order of the blocks does not change the result.
        If DK <= 6 Then
            Get_M_LT = 50
        End If
        If DK = 8 Or DK = 7 Then
            Get_M_LT = 60
        End If
        If DK = 10 Or DK = 9 Then
            Get_M_LT = 80
        End If
        If DK >= 11 Then
            Get_M_LT = 100
        End If
    End Function
    ''' <summary>
    ''' Multiplies the diameter squared by 0.006165376. Diameter 10 gives 0.6165, which callers
    ''' multiply by length in millimetres and divide by 1000.
    ''' </summary>
    Public Function Fi_To_Mass_LT(ByVal Fi) As Double
        ' Fi is untyped, so the ^ operator works in Double. Diameter 12 gives 144 * 0.006165376 =
        ' 0.8878.
        Fi_To_Mass_LT = Fi ^ 2 * 0.006165376
    End Function
    ''' <summary>
    ''' Inserts the header block "TIEUDE.BTKD" at insPoint. The block must already be defined, or
    ''' the indexer throws and nothing is committed.
    ''' </summary>
    Public Sub Insert_TK_Title_LT(ByVal insPoint As Point3d)
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acLckDoc As DocumentLock = acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Unlike Add_TK_Ex_LT, this method creates no attribute references, so the title
                ' block goes in with its geometry only.
                Dim BlkRecdId As ObjectId = acBlkTbl("TIEUDE.BTKD")

                Dim acBlkRef As BlockReference
                ' A new BlockReference takes insPoint as its insertion point with scale 1 and no
                ' rotation. Draw_Thong_Ke_LT starts the first element 350 units below this point.
                acBlkRef = New BlockReference(insPoint, BlkRecdId)
                acBlkRef.Layer = "LA.TEXT"
                acBlkTblRec.AppendEntity(acBlkRef)
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                acTrans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Pattern shared by every Add_TK_Type_LT_n_Ex. It builds the cut length DAI from the shape's
    ''' dimensions and adds laps. Then it derives the total count SLA, total length DT and weight
    ''' TL, and draws the row through Add_TK_Ex_LT with type id n.
    ''' </summary>
    Public Sub Add_TK_Type_LT_1_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        ' SLA is the bar count per element times the number of elements. A fractional product is
        ' rounded by CType to the nearest integer, with halves going to the even neighbour.
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' A type 1 bar's cut length is L2 alone, so L2 = 3200 gives DAI 3200. Only lengths over
        ' 11700 change in the next step.
        DAI = CType(L2, Integer)
        ' DAI is an Integer, so the lap-adjusted length is rounded back to whole millimetres.
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        ' DT is the total length in metres. DAI * SLA is multiplied as Integer, so a product above
        ' 2,147,483,647 throws OverflowException before the division.
        DT = DAI * SLA / 1000
        Dim TL As Double
        ' Same mass formula as Fi_To_Mass_LT. With DAI 3200, SLA 12 and DK 12, DT is 38.4 and TL
        ' is 144 * 0.006165376 * 38.4 = 34.09.
        TL = DK ^ 2 * 0.006165376 * DT
        ' Dimensions this shape does not take are left at 0. Any attribute with those tags in the
        ' block shows 0.
        Add_TK_Ex_LT(X, Y, 1, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Types 2, 3 and 4 take the same arguments and compute DAI the same way. Only the id passed on
    ''' differs, and it selects block TH.3, TH.4 or TH.5.
    ''' </summary>
    Public Sub Add_TK_Type_LT_2_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        ' This is bars per element times element count: 6 bars in each of 4 elements gives SLA 24.
        ' The SLA attribute shows 24 and SL1 shows 6.
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' The bar is L2 plus an M at each end. L2 = 3000 and M = 100 give 3200 before laps.
        DAI = CType(L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        ' DAI 3200 and SLA 24 give 76800 / 1000 = 76.8 metres in total.
        DT = DAI * SLA / 1000
        Dim TL As Double
        ' DK 12 gives 144 * 0.006165376 * 76.8 = 68.18, which becomes 68.2 when Add_TK_Ex_LT
        ' rounds it for the TL attribute.
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 2, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_3_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer

        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same formula as type 2. L2 = 2000 and M = 150 give 2300, the same value Get_TK_TL_LT
        ' case 3 computes for the weight summary.
        DAI = CType(L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 3, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_4_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer

        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same formula as types 2 and 3; the only difference is id 4, which inserts block TH.5.
        DAI = CType(L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 4, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_5_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' The two legs are summed: L1 = 400 and L2 = 2500 give 2900. Types 17, 58, 59 and 60 use
        ' the same sum.
        DAI = CType(L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 5, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_6_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' One M is added here, not two: L1 = 300, L2 = 2000 and M = 100 give 2400. Type 18 uses
        ' the same sum.
        DAI = CType(L1 + L2 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 6, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_7_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Like type 6 but with M at both ends: 300 + 2000 + 2 * 100 = 2500. Type 19 uses the same
        ' sum.
        DAI = CType(L1 + L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 7, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_8_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Three segments are summed: 200 + 3000 + 200 = 3400. Types 9, 16, 20, 38, 39, 46, 47, 52,
        ' 54, 61, 62 and 63 compute DAI the same way.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 8, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_9_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 9 selects block TH.10.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 9, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_10_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Three segments plus one M: 200 + 3000 + 200 + 100 = 3500. Types 48, 53, 55 and 56 use
        ' the same sum.
        DAI = CType(L1 + L2 + L3 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 10, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_11_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Three segments plus two M: 200 + 3000 + 200 + 2 * 100 = 3600. Types 22, 26, 30 and 57
        ' use the same sum.
        DAI = CType(L1 + L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 11, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_12_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L2 and M each count twice: L1 = 1000, L2 = 300 and M = 100 give 1000 + 600 + 200 = 1800.
        ' Type 35 uses the same sum.
        DAI = CType(L1 + 2 * L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 12, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_13_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Every dimension counts twice: L1 = 400, L2 = 250 and M = 80 give 800 + 500 + 160 = 1460.
        DAI = CType(2 * L1 + 2 * L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 13, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_14_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L1 and L2 count twice and L3 once: 400, 250 and 100 give 800 + 500 + 100 = 1400. Types
        ' 27, 37 and 42 use the same sum.
        DAI = CType(2 * L1 + 2 * L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 14, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' D is taken in place of any L value, so L1 to L7 all reach the row as 0. Only D and M
    ''' describe the shape.
    ''' </summary>
    Public Sub Add_TK_Type_LT_15_Ex(ByVal X, ByVal Y, ByVal SH, ByVal D, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L1 As Integer
        Dim L2 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' 3.14 * D + 2 * M. D = 200 and M = 80 give 628 + 160 = 788.
        DAI = CType(3.14 * D + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex_LT(X, Y, 15, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_16_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim L7 As Integer
        Dim DAI As Integer
        ' Same sum as type 8. Get_TK_TL_LT case 16 uses the same sum for the weight summary.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 16, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_17_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 5. L1 = 150 and L2 = 11600 give 11750, which is over 11700, so with a
        ' lap of 400 and DK 12 the next line returns 11750 + 400 = 12150.
        DAI = CType(L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 17, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_18_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 6; id 18 selects block TH.19.
        DAI = CType(L1 + L2 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 18, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    Public Sub Add_TK_Type_LT_19_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 7; id 19 selects block TH.20.
        DAI = CType(L1 + L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 19, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    Public Sub Add_TK_Type_LT_20_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim L7 As Integer
        Dim DAI As Integer
        ' Same sum as type 8, matching Get_TK_TL_LT case 20.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 20, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_21_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L3 counts twice and the other four once: 100, 200, 300, 200 and 100 give 100 + 200 + 600
        ' + 200 + 100 = 1200.
        DAI = CType(L1 + L2 + 2 * L3 + L4 + L5, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 21, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_22_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 11; id 22 selects block TH.23.
        DAI = CType(L1 + L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 22, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_23_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Four segments are summed: 100 + 500 + 500 + 100 = 1200. Types 24, 36, 49 and 64 use the
        ' same sum.
        DAI = CType(L1 + L2 + L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 23, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_24_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 23, matching Get_TK_TL_LT case 24.
        DAI = CType(L1 + L2 + L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 24, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_25_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Four segments plus two M: 100 + 500 + 500 + 100 + 2 * 50 = 1300. Types 31 and 51 use the
        ' same sum.
        DAI = CType(L1 + L2 + L3 + L4 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 25, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_26_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 11; id 26 selects block TH.27.
        DAI = CType(L1 + L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 26, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_27_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 14, matching Get_TK_TL_LT case 27.
        DAI = CType(2 * L1 + 2 * L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 27, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_28_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L2 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L1 and M each count twice: L1 = 500 and M = 100 give 1000 + 200 = 1200.
        DAI = CType(2 * L1 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 28, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' H arrives in the H slot and is passed through untouched. L2 to L7, R and D reach the row as
    ''' 0.
    ''' </summary>
    Public Sub Add_TK_Type_LT_29_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal H, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim L2 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' H only fills the H attribute and takes no part in the length. L1 = 300 and M = 75 give
        ' 1200 + 150 = 1350.
        DAI = CType(4 * L1 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 29, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_30_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 11; id 30 selects block TH.31.
        DAI = CType(L1 + L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 30, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_31_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 25; id 31 selects block TH.32.
        DAI = CType(L1 + L2 + L3 + L4 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 31, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_32_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' R is scaled by 3.14 and the total is rounded to an Integer. R = 110, L1 = 500, L2 = 200
        ' and M = 50 give 345.4 + 1000 + 400 + 100 = 1845.4, which is stored as 1845.
        DAI = CType(3.14 * R + 2 * L1 + 2 * L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 32, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_33_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L1, L2 and L3 count twice and L4 once: 100, 200, 300 and 400 give 200 + 400 + 600 + 400
        ' = 1600.
        DAI = CType(2 * L1 + 2 * L2 + 2 * L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 33, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_34_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Like type 14 with two M added: 400, 250, 100 and M = 50 give 800 + 500 + 100 + 100 =
        ' 1500.
        DAI = CType(2 * L1 + 2 * L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 34, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_35_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 12; id 35 selects block TH.36.
        DAI = CType(L1 + 2 * L2 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 35, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_36_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 23; id 36 selects block TH.37.
        DAI = CType(L1 + L2 + L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 36, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_37_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 14. Draw_TK_Unit_LT gives this type a double-height row, so its block
        ' sits 180 below the previous row's bottom edge.
        DAI = CType(2 * L1 + 2 * L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 37, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_38_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8, matching Get_TK_TL_LT case 38.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 38, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    Public Sub Add_TK_Type_LT_39_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 39 selects block TH.40.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 39, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub
    ''' <summary>
    ''' R takes the bend slot that type 32 also uses. M is not taken here, so the M attribute shows
    ''' 0.
    ''' </summary>
    Public Sub Add_TK_Type_LT_40_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Uses 3.14 for the bend. R = 100, L1 = 500 and L2 = 200 give 314 + 1000 + 400 = 1714.
        DAI = CType(3.14 * R + 2 * L1 + 2 * L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 40, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_41_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L1 counts twice: L1 = 300 and L2 = 2000 give 2600.
        DAI = CType(2 * L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 41, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_42_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 14; id 42 selects block TH.43.
        DAI = CType(2 * L1 + 2 * L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 42, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_43_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Four segments plus one M: 100 + 500 + 500 + 100 + 50 = 1250. Types 50 and 65 use the
        ' same sum.
        DAI = CType(L1 + L2 + L3 + L4 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 43, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_44_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' L3 and L4 count twice and the other four once, so six values of 100 give 800.
        DAI = CType(L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_45_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' This is the only type that takes all seven L values. L4 and L5 count twice, so seven
        ' values of 100 give 900.
        DAI = CType(L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_46_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 46 selects block TH.47.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 46, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_47_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 47 selects block TH.48.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 47, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_48_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 10; id 48 selects block TH.49.
        DAI = CType(L1 + L2 + L3 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 48, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_49_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 23; id 49 selects block TH.50.
        DAI = CType(L1 + L2 + L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 49, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_50_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 43; id 50 selects block TH.51.
        DAI = CType(L1 + L2 + L3 + L4 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 50, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_51_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 25; id 51 selects block TH.52.
        DAI = CType(L1 + L2 + L3 + L4 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 51, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_52_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 52 selects block TH.53.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 52, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_53_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 10; id 53 selects block TH.54.
        DAI = CType(L1 + L2 + L3 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 53, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_54_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 54 selects block TH.55.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 54, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_55_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 10; id 55 selects block TH.56.
        DAI = CType(L1 + L2 + L3 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 55, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_56_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 10; id 56 selects block TH.57.
        DAI = CType(L1 + L2 + L3 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 56, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_57_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 11; id 57 selects block TH.58.
        DAI = CType(L1 + L2 + L3 + 2 * M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 57, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_58_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 5; id 58 selects block TH.59.
        DAI = CType(L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 58, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_59_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 5; id 59 selects block TH.60.
        DAI = CType(L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 59, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_60_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 5; id 60 selects block TH.61.
        DAI = CType(L1 + L2, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 60, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_61_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 61 selects block TH.62.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 61, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_62_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 62 selects block TH.63.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 62, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_63_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 8; id 63 selects block TH.64.
        DAI = CType(L1 + L2 + L3, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 63, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_64_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim M As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 23; id 64 selects block TH.65.
        DAI = CType(L1 + L2 + L3 + L4, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 64, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    Public Sub Add_TK_Type_LT_65_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer
        Dim R As Integer
        Dim D As Integer
        Dim H As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        SLA = CType(SL1 * CK_Num, Integer)
        Dim DAI As Integer
        ' Same sum as type 43; id 65 selects block TH.66.
        DAI = CType(L1 + L2 + L3 + L4 + M, Integer)
        DAI = Hieu_Chinh_Chieu_Dai_LT(DAI, DK)
        Dim DT As Double
        DT = DAI * SLA / 1000
        Dim TL As Double
        TL = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex_LT(X, Y, 65, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Inserts one schedule row as a block reference at (X, Y) and fills its attributes by tag. All
    ''' values arrive as Object and are turned into text by implicit conversion.
    ''' </summary>
    Public Sub Add_TK_Ex_LT(ByVal X, ByVal Y, ByVal tkID, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal M, ByVal R, ByVal D, ByVal H, ByVal DK, ByVal DAI, ByVal SL1, ByVal SLA, ByVal DT, ByVal TL)
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acLckDoc As DocumentLock = acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Shape type n uses the block named "TH." followed by n + 1. Type 1 inserts "TH.2"
                ' and type 40 inserts "TH.41". The definition must already be in the drawing.
                ' Otherwise the indexer throws, and the transaction is disposed without Commit, so
                ' nothing is added.
                Dim BlkRecdId As ObjectId = acBlkTbl("TH." + (tkID + 1).ToString.Trim)
                Dim acBlkRef As BlockReference

                ' A new BlockReference has scale 1 and no rotation, so the block's own coordinates
                ' map directly onto the point (X, Y).
                acBlkRef = New BlockReference(New Point3d(X, Y, 0), BlkRecdId)
                ' The reference is appended to model space before its attributes are built.
                ' SetAttributeFromBlock below reads this reference's transform, and each attribute
                ' is attached to this same reference.
                acBlkTblRec.AppendEntity(acBlkRef)

                Dim acBlkTblRec1 As BlockTableRecord
                ' This is the definition record that BlkRecdId points to. It is iterated only to
                ' find attribute definitions.
                acBlkTblRec1 = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForWrite)

                Dim acEnt As Entity
                ' Walks the block definition and creates one AttributeReference for each
                ' AttributeDefinition it finds. Other entities in the definition are left alone.
                For Each acObjID As ObjectId In acBlkTblRec1
                    acEnt = acTrans.GetObject(acObjID, OpenMode.ForWrite)
                    Dim acAttRef As AttributeReference
                    ' The comparison is by runtime type name, so only objects whose exact class is
                    ' AttributeDefinition get a reference.
                    If acEnt.GetType().Name = "AttributeDefinition" Then
                        Dim acAtt As AttributeDefinition
                        acAtt = acEnt
                        acAttRef = New AttributeReference
                        ' Places the attribute with the reference's transform, so it follows the
                        ' insertion point, scale and rotation.
                        acAttRef.SetAttributeFromBlock(acAtt, acBlkRef.BlockTransform)
                        ' A tag that matches none of these keeps the default text from its
                        ' definition.
                        If acAttRef.Tag = "SH" Then
                            ' Each If tests a different tag, so at most one of them assigns for a
                            ' given attribute. The Object value is converted to text implicitly,
                            ' so an Integer 0 prints as 0.
                            acAttRef.TextString = SH
                        End If
                        If acAttRef.Tag = "L1" Then
                            acAttRef.TextString = L1
                        End If
                        If acAttRef.Tag = "L2" Then
                            acAttRef.TextString = L2
                        End If
                        If acAttRef.Tag = "L3" Then
                            acAttRef.TextString = L3
                        End If
                        If acAttRef.Tag = "L4" Then
                            acAttRef.TextString = L4
                        End If
                        If acAttRef.Tag = "L5" Then
                            acAttRef.TextString = L5
                        End If
                        If acAttRef.Tag = "L6" Then
                            acAttRef.TextString = L6
                        End If
                        If acAttRef.Tag = "L7" Then
                            acAttRef.TextString = L7
                        End If
                        If acAttRef.Tag = "M" Then
                            acAttRef.TextString = M
                        End If
                        If acAttRef.Tag = "R" Then
                            acAttRef.TextString = R
                        End If
                        If acAttRef.Tag = "D" Then
                            acAttRef.TextString = D
                        End If
                        If acAttRef.Tag = "H" Then
                            acAttRef.TextString = H
                        End If
                        If acAttRef.Tag = "DK" Then
                            acAttRef.TextString = DK
                        End If
                        If acAttRef.Tag = "DAI" Then
                            acAttRef.TextString = DAI
                        End If
                        If acAttRef.Tag = "SL1" Then
                            acAttRef.TextString = SL1
                        End If
                        If acAttRef.Tag = "SLA" Then
                            acAttRef.TextString = SLA
                        End If
                        If acAttRef.Tag = "DT" Then
                            ' Only DT and TL are rounded, to one decimal. Every other value is
                            ' written as passed.
                            acAttRef.TextString = Math.Round(DT, 1)
                        End If
                        If acAttRef.Tag = "TL" Then
                            acAttRef.TextString = Math.Round(TL, 1)
                        End If
                        ' The attribute is attached to the reference first and then registered
                        ' with the transaction. The order matches the one used for the reference
                        ' itself.
                        acBlkRef.AttributeCollection.AppendAttribute(acAttRef)
                        ' This line runs once per attribute. A block whose definition holds no
                        ' attribute definitions never reaches it, so that reference keeps the
                        ' layer it was created with.
                        acBlkRef.Layer = "LA.TEXT"
                        acTrans.AddNewlyCreatedDBObject(acAttRef, True)
                    End If
                Next
                ' The reference is registered with the transaction only after all its attributes
                ' are attached.
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                ' A single commit keeps the reference and all its attributes together. A failure
                ' partway through leaves none of them in the drawing.
                acTrans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Repeats the cut-length formula of each shape type, without the lap adjustment. Any type with
    ''' no Case here returns 0 and so adds no weight to the summary. Types 15 and 40 are measured
    ''' with Math.PI here.
    ''' </summary>
    Public Function Get_TK_TL_LT(ByVal TK_ID As Integer)
        Dim TL As Double
        Dim Fi As Double
        Fi = TK_List_LT(TK_ID).D_Fi_LT
        Dim l1 As Double
        Dim l2 As Double
        Dim l3 As Double
        Dim l4 As Double
        Dim l5 As Double
        Dim l6 As Double
        Dim l7 As Double
        Dim m As Double
        Dim r As Double
        Dim d As Double
        Dim h As Double
        ' The Integer fields are widened to Double, so the formulas below, including the Math.PI
        ' ones, are not rounded to whole millimetres.
        l1 = TK_List_LT(TK_ID).F_L1_LT
        l2 = TK_List_LT(TK_ID).G_L2_LT
        l3 = TK_List_LT(TK_ID).H_L3_LT
        l4 = TK_List_LT(TK_ID).I_L4_LT
        l5 = TK_List_LT(TK_ID).J_L5_LT
        l6 = TK_List_LT(TK_ID).K_L6_LT
        l7 = TK_List_LT(TK_ID).L_L7_LT
        m = TK_List_LT(TK_ID).M_M_LT
        r = TK_List_LT(TK_ID).N_R_LT
        d = TK_List_LT(TK_ID).P_D_LT
        h = TK_List_LT(TK_ID).Q_H_LT

        ' These cases are the same eighteen types that Draw_TK_Unit_LT sends to a block, so each
        ' drawn row gets a matching weight. The types that Draw_TK_Unit_LT lists with empty cases
        ' fall through here and get 0.
        Select Case TK_List_LT(TK_ID).C_Type_LT
            Case 1
                TL = l2
            Case 3
                TL = l2 + 2 * m
            Case 5
                TL = l1 + l2
            Case 8
                TL = l1 + l2 + l3
            Case 12
                TL = l1 + 2 * l2 + 2 * m
            Case 13
                TL = 2 * l1 + 2 * l2 + 2 * m
            Case 15
                ' D = 200 and M = 80 give 628.32 + 160 = 788.32 here, while the row built by
                ' Add_TK_Type_LT_15_Ex shows 788.
                TL = Math.PI * d + 2 * m
            Case 16
                TL = l1 + l2 + l3
            Case 17
                TL = l1 + l2
            Case 20
                TL = l1 + l2 + l3
            Case 21
                TL = l1 + l2 + 2 * l3 + l4 + l5
            Case 23
                TL = l1 + l2 + l3 + l4
            Case 24
                TL = l1 + l2 + l3 + l4
            Case 27
                TL = 2 * l1 + 2 * l2 + l3
            Case 29
                TL = 4 * l1 + 2 * m
            Case 37
                TL = 2 * l1 + 2 * l2 + l3
            Case 38
                TL = l1 + l2 + l3
            Case 40
                ' R = 100, L1 = 500 and L2 = 200 give 1714.16 here, against 1714 in the drawn row.
                TL = 2 * l1 + 2 * l2 + Math.PI * r
        End Select
        ' The function has no As clause, so TL is returned as Object. Draw_TK_Unit_LT converts it
        ' to Decimal on assignment.
        Get_TK_TL_LT = TL
    End Function
    ''' <summary>
    ''' Walks back from TK_ID to the nearest header row (symbol 1) and returns its count. If none is
    ''' found, CK_ID stays 0 and row 0's count is returned.
    ''' </summary>
    Public Function GET_TK_SLCK_LT(ByVal TK_ID As Integer)
        Dim CK_ID As Integer
        Dim i As Integer
        ' The walk starts at TK_ID itself, so a header row passed in returns its own count. For a
        ' bar at index 5 under a header at 2, rows 5, 4, 3 and 2 are checked and row 2's count is
        ' returned.
        For i = TK_ID To 1 Step -1
            If TK_List_LT(i).A_Symbol_LT = 1 Then
                CK_ID = i
                Exit For
            End If
        Next
        GET_TK_SLCK_LT = TK_List_LT(CK_ID).E_SL_LT
    End Function
    ''' <summary>
    ''' Counts bar rows (symbol 2) after the header up to the next header or TK_Num_LT. Rows with
    ''' any other symbol value are passed over without being counted.
    ''' </summary>
    Public Function GET_CK_SLTK_LT(ByVal CK_ID) As Integer
        Dim TK_Count As Integer
        TK_Count = 0
        ' With a header at 1, bars at 2 and 3 and the next header at 4, the loop counts rows 2 and
        ' 3, stops on 4 and returns 2. If CK_ID is TK_Num_LT or beyond, the loop does not run and
        ' 0 is returned.
        For i = CK_ID + 1 To TK_Num_LT Step 1
            If TK_List_LT(i).A_Symbol_LT = 2 Then
                TK_Count += 1
            End If
            ' The symbol-2 test runs first, but a header row never holds 2, so the header that
            ' ends the loop is never counted.
            If TK_List_LT(i).A_Symbol_LT = 1 Then
                Exit For
            End If
        Next
        GET_CK_SLTK_LT = TK_Count
    End Function
    ''' <summary>
    ''' The table is built 2000 units to the left of insPoint, with the title block on top and then
    ''' each element below it.
    ''' </summary>
    Public Sub Draw_Thong_Ke_LT(ByVal insPoint As Point3d)
        Dim x_thongke As Double
        ' The offset of 2000 is larger than the table width of 1890, so the table's right edge
        ' ends 110 left of insPoint.X.
        x_thongke = 2000
        Dim Current_Point As Point3d
        ' With insPoint at (5000, 0), the title goes in at (3000, 0) and the first element starts
        ' at (3000, -350).
        Insert_TK_Title_LT(New Point3d(insPoint.X - x_thongke, insPoint.Y, 0))
        Current_Point = New Point3d(insPoint.X - x_thongke, insPoint.Y - SYS_TK_TITLE_HEIGHT_LT, 0)

        Dim i As Integer
        ' Units are drawn in array order. Each starts where the previous one ended, because
        ' Draw_TK_Unit_LT moves Current_Point down by the height it used.
        For i = 1 To TK_Num_LT Step 1
            ' Only header rows start a unit. Bar rows are consumed by Draw_TK_Unit_LT.
            If TK_List_LT(i).A_Symbol_LT = 1 Then
                Draw_TK_Unit_LT(i, Current_Point)
            End If
        Next i
        ' The outer verticals at offsets 0, 150 and 1890 are drawn last, because the table's full
        ' height is known only after every unit has moved Current_Point down.
        Add_Line_LT(insPoint.X - x_thongke, insPoint.Y - SYS_TK_TITLE_HEIGHT_LT, insPoint.X - x_thongke, Current_Point.Y, "LA.BT")
        Add_Line_LT(insPoint.X - x_thongke + 150, insPoint.Y - SYS_TK_TITLE_HEIGHT_LT, insPoint.X - x_thongke + 150, Current_Point.Y, "LA.BT")
        Add_Line_LT(insPoint.X - x_thongke + 1890, insPoint.Y - SYS_TK_TITLE_HEIGHT_LT, insPoint.X - x_thongke + 1890, Current_Point.Y, "LA.BT")
    End Sub
    ''' <summary>
    ''' Draws one element: a row per bar (two for some shapes), the grid lines, a per-diameter
    ''' weight line, and the element name down the left column. Current_Point is ByRef and comes
    ''' back at the bottom of this block, so the next element stacks directly beneath.
    ''' </summary>
    Public Sub Draw_TK_Unit_LT(ByVal CK_ID As Integer, ByRef Current_Point As Point3d)
        Dim TK_Count As Integer
        ' Counting comes first, so the loop below knows how many rows after CK_ID to read.
        TK_Count = GET_CK_SLTK_LT(CK_ID)
        ' An element with no bar rows draws nothing, not even its name, and leaves Current_Point
        ' where it was.
        If TK_Count = 0 Then Exit Sub
        ' Coordinates are kept as Decimal from here on, so row offsets such as oy - 3 * 90 are
        ' computed exactly.
        Dim ox As Decimal = Current_Point.X
        Dim oy As Decimal = Current_Point.Y
        Dim y As Decimal = oy
        Dim fi_ck As Decimal = TK_List_LT(CK_ID).D_Fi_LT / 1000
        ' Slots are used from index 1, so one element can list at most 10 distinct diameters. An
        ' eleventh raises IndexOutOfRangeException.
        Dim r_temp(0 To 10) As Integer
        Dim m_temp(0 To 10) As Decimal
        ' r_count is the number of distinct diameters placed so far in r_temp and m_temp. Slot 0
        ' of both arrays is never used.
        Dim r_count As Integer = 0
        ' This starts at 0 and grows by 1 or 2 per bar. After three single-row bars and one type
        ' 40 bar it is 5, and the rows end 450 below oy.
        Dim TK_count1 As Integer = 0
        ' The loop runs once per bar. i is the offset from the header, so bar i is at index CK_ID
        ' + i.
        For i = 1 To TK_Count Step 1
            Dim ten_cau_kien As String
            Dim Sym_no As Integer
            Dim [type] As Integer
            Dim Fi As Integer
            Dim SL As Integer
            Dim l1 As Integer
            Dim l2 As Integer
            Dim l3 As Integer
            Dim l4 As Integer
            Dim l5 As Integer
            Dim l6 As Integer
            Dim l7 As Integer
            Dim m As Integer
            Dim r As Integer
            Dim d As Integer
            Dim h As Integer


            ' Bar rows are read by position: CK_ID + 1 through CK_ID + TK_Count. They must follow
            ' their header row with nothing in between.
            ten_cau_kien = TK_List_LT(CK_ID + i).B_Name_LT
            [type] = TK_List_LT(CK_ID + i).C_Type_LT
            Fi = TK_List_LT(CK_ID + i).D_Fi_LT
            ' SL is the number of bars per element for this row. The header's count is applied
            ' separately through so_luong_ck.
            SL = TK_List_LT(CK_ID + i).E_SL_LT
            l1 = TK_List_LT(CK_ID + i).F_L1_LT
            l2 = TK_List_LT(CK_ID + i).G_L2_LT
            l3 = TK_List_LT(CK_ID + i).H_L3_LT
            l4 = TK_List_LT(CK_ID + i).I_L4_LT
            l5 = TK_List_LT(CK_ID + i).J_L5_LT
            l6 = TK_List_LT(CK_ID + i).K_L6_LT
            l7 = TK_List_LT(CK_ID + i).L_L7_LT
            m = TK_List_LT(CK_ID + i).M_M_LT
            r = TK_List_LT(CK_ID + i).N_R_LT
            d = TK_List_LT(CK_ID + i).P_D_LT
            h = TK_List_LT(CK_ID + i).Q_H_LT
            ' This is the header row's count, which multiplies every bar count in the element.
            Dim so_luong_ck As Integer = TK_List_LT(CK_ID).E_SL_LT
            Select Case [type]
                ' Shapes 29, 37 and 40 take two rows of height and all others one. TK_count1 is
                ' the running row count, not the bar count.
                Case 29, 37, 40
                    TK_count1 = TK_count1 + 2
                Case Else
                    TK_count1 = TK_count1 + 1
            End Select
            ' y is the bottom edge of the current row, and the shape block is inserted there. With
            ' one single-row bar and one double-row bar, the second block sits 3 * 90 = 270 below
            ' oy.
            y = oy - TK_count1 * SYS_TK_ROW_HEIGHT_LT
            ' The last row gets no separator here. Its bottom edge is drawn across the full width
            ' from ox + 150 after the loop ends.
            If i < TK_Count Then
                ' The span from ox + 250 to ox + 855 gets no horizontal separator between rows.
                Add_Line_LT(ox + 150, y, ox + 250, y, "LA.BT")
                Add_Line_LT(ox + 855, y, ox + 1890, y, "LA.BT")
            End If
            ' Every block is inserted at ox + 150, right of the name column, at the row's bottom
            ' edge y. A type that matches no Case here, such as 30, draws no block.
            Select Case [type]
                Case 1
                    ' The bar row's own name, trimmed of its fixed-length padding, goes to the SH
                    ' attribute. Fi is passed as DK and SL as SL1.
                    Add_TK_Type_LT_1_Ex(ox + 150, y, ten_cau_kien.Trim, l2, Fi, SL, so_luong_ck)
                Case 3
                    Add_TK_Type_LT_3_Ex(ox + 150, y, ten_cau_kien.Trim, l2, m, Fi, SL, so_luong_ck)
                Case 5
                    Add_TK_Type_LT_5_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, Fi, SL, so_luong_ck)
                Case 8
                    Add_TK_Type_LT_8_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 12
                    Add_TK_Type_LT_12_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, m, Fi, SL, so_luong_ck)
                Case 13
                    Add_TK_Type_LT_13_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, m, Fi, SL, so_luong_ck)
                Case 15
                    Add_TK_Type_LT_15_Ex(ox + 150, y, ten_cau_kien.Trim, d, m, Fi, SL, so_luong_ck)
                Case 16
                    Add_TK_Type_LT_16_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 17
                    Add_TK_Type_LT_17_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, Fi, SL, so_luong_ck)
                Case 20
                    Add_TK_Type_LT_20_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 21
                    Add_TK_Type_LT_21_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, l4, l5, Fi, SL, so_luong_ck)
                Case 23
                    Add_TK_Type_LT_23_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, l4, Fi, SL, so_luong_ck)
                Case 24
                    Add_TK_Type_LT_24_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, l4, Fi, SL, so_luong_ck)
                Case 27
                    Add_TK_Type_LT_27_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 29
                    ' Type 29 is the only call that passes h.
                    Add_TK_Type_LT_29_Ex(ox + 150, y, ten_cau_kien.Trim, l1, m, h, Fi, SL, so_luong_ck)
                Case 37
                    Add_TK_Type_LT_37_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 38
                    Add_TK_Type_LT_38_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, l3, Fi, SL, so_luong_ck)
                Case 40
                    ' Type 40 passes r. Type 32 also takes R but has no Case here.
                    Add_TK_Type_LT_40_Ex(ox + 150, y, ten_cau_kien.Trim, l1, l2, r, Fi, SL, so_luong_ck)
                ' These shape types draw no block. Their row is still reserved and a weight entry
                ' is still made from Get_TK_TL_LT.
                Case 2
                Case 4
                Case 6
                Case 7
                Case 9
                Case 10
                Case 11
                Case 14
                Case 18
                Case 19
                Case 22
                Case 25
                Case 26
                Case 28
                Case 39
            End Select
            Dim Tong_chieu_dai As Decimal
            Dim Khoi_luong_1_cai As Double
            Dim Khoi_luong_1CK_Doan_nay As Double
            Dim Khoi_luong As Decimal
            ' The summary weight takes its length from Get_TK_TL_LT, not from the DAI drawn in the
            ' row. It gets the same lap adjustment next, so a shape formula changed in one place
            ' has to be changed in the other.
            Tong_chieu_dai = Get_TK_TL_LT(CK_ID + i)
            ' Fi is the same diameter the row's DAI was adjusted with, so bars with Fi below 10
            ' keep the unadjusted length here as well.
            Tong_chieu_dai = Hieu_Chinh_Chieu_Dai_LT(Tong_chieu_dai, Fi)
            ' Length is in millimetres, so dividing by 1000 gives the mass of one bar. A 2000 mm
            ' bar of diameter 10 weighs 2000 * 0.6165 / 1000 = 1.233.
            Khoi_luong_1_cai = CType(Tong_chieu_dai, Double) * Fi_To_Mass_LT(Fi) / 1000
            ' The mass of one bar is multiplied by the bars per element: 1.233 with 4 bars gives
            ' 4.932.
            Khoi_luong_1CK_Doan_nay = Khoi_luong_1_cai * TK_List_LT(CK_ID + i).E_SL_LT
            ' Scales by bars per element and then by the element count. For 4 bars per element and
            ' 3 elements, 1.233 becomes 14.8.
            Khoi_luong = Khoi_luong_1CK_Doan_nay * TK_List_LT(CK_ID).E_SL_LT
            ' Masses are merged per distinct diameter. The first bar of a new diameter opens a new
            ' slot at r_count.
            Dim found_fi As Boolean = False
            ' The search covers only the filled slots, 1 to r_count. On the first bar r_count is
            ' 0, so the loop is skipped and a new slot is opened.
            For r_found = 1 To r_count
                If Fi = r_temp(r_found) Then
                    m_temp(r_found) = m_temp(r_found) + Khoi_luong
                    found_fi = True
                    Exit For
                End If
            Next
            ' Every bar either joins a slot or opens one, and TK_Count is at least 1 here, so
            ' r_count ends at 1 or more and the summary below lists at least one diameter.
            If found_fi = False Then
                r_count += 1
                r_temp(r_count) = Fi
                m_temp(r_count) = Khoi_luong
            End If
        Next
        ' After the loop, y is the bottom of the last bar row. The vertical dividers run from oy
        ' down to it.
        Add_Line_LT(ox + 150, y, ox + 1890, y, "LA.BT")
        ' The dividers sit at offsets 250, 855, 980, 1200, 1325, 1450 and 1670. Together with the
        ' lines at 150 and 1890 drawn by Draw_Thong_Ke_LT, they frame the columns of every row.
        Add_Line_LT(ox + 250, oy, ox + 250, y, "LA.BT")
        Add_Line_LT(ox + 855, oy, ox + 855, y, "LA.BT")
        Add_Line_LT(ox + 980, oy, ox + 980, y, "LA.BT")
        Add_Line_LT(ox + 1200, oy, ox + 1200, y, "LA.BT")
        Add_Line_LT(ox + 1325, oy, ox + 1325, y, "LA.BT")
        Add_Line_LT(ox + 1450, oy, ox + 1450, y, "LA.BT")
        Add_Line_LT(ox + 1670, oy, ox + 1670, y, "LA.BT")
        ' Example for two single-row bars with three diameters: the rows end at oy - 180, the
        ' summary band moves y to oy - 270, and the name is centred at oy - 135.
        Dim ii As Integer
        ' Exchange sort by diameter, ascending, so the summary reads from the smallest bar up.
        ' Each mass is swapped together with its diameter to keep the pairs aligned.
        For i = 1 To r_count - 1 Step 1
            For j = i + 1 To r_count Step 1
                Dim r_tg As Integer
                Dim m_tg As Decimal
                If r_temp(i) > r_temp(j) Then
                    r_tg = r_temp(i)
                    m_tg = m_temp(i)
                    r_temp(i) = r_temp(j)
                    m_temp(i) = m_temp(j)
                    r_temp(j) = r_tg
                    m_temp(j) = m_tg
                End If
            Next
        Next
        ' The heading sits at the left of the summary band, 60 below the last bar row, on the same
        ' line as the first row of entries.
        Add_Text_Left_with_Height_Style_Layer_LT(ox + 170, y - 60, "Tổng hợp thép theo đường kính (kg):", 25, "S.STEXT", "LA.TEXT")
        If r_count < 6 Then
            Dim t As String
            For ii = 1 To r_count
                ' "%%c" is the AutoCAD control code that prints the diameter symbol. The mass is
                ' rounded to one decimal, so 14.7984 shows as 14.8.
                t = "%%c" + r_temp(ii).ToString.Trim + ": " + Math.Round(m_temp(ii), 1).ToString.Trim
                ' Entries start at ox + 650 and sit 220 apart, so the third one lands at ox +
                ' 1090.
                Add_Text_Left_with_Height_Style_Layer_LT(ox + 650 + (ii - 1) * 220, y - 60, t, 25, "S.STEXT", "LA.TEXT")
            Next
        Else
            ' The first five entries are the smallest diameters after sorting, and they go on the
            ' first line.
            For ii = 1 To 5
                Dim t As String
                t = "%%c" + r_temp(ii).ToString.Trim + ": " + Math.Round(m_temp(ii), 1).ToString.Trim
                Add_Text_Left_with_Height_Style_Layer_LT(ox + 650 + (ii - 1) * 220, y - 60, t, 25, "S.STEXT", "LA.TEXT")
            Next
            ' Entry 6 goes under entry 1 at ox + 650, entry 7 under entry 2, and so on.
            For ii = 1 To r_count - 5
                Dim t As String
                t = "%%c" + r_temp(ii + 5).ToString.Trim + ": " + Math.Round(m_temp(ii + 5), 1).ToString.Trim
                Add_Text_Left_with_Height_Style_Layer_LT(ox + 650 + (ii - 1) * 220, y - 60 - SYS_TK_ROW_HEIGHT_LT, t, 25, "S.STEXT", "LA.TEXT")
            Next
            ' This moves y down one extra band to make room for the second line, before the common
            ' step below.
            y = y - SYS_TK_ROW_HEIGHT_LT
        End If
        ' The weight summary sits in one extra 90-high band under the bar rows (two bands when six
        ' or more diameters are listed), with each line of text 60 below its band's top.
        y = y - SYS_TK_ROW_HEIGHT_LT
        ' The name is centred halfway between the element's top and the new bottom, so it must be
        ' drawn after y is final.
        Call Add_CK_Name_LT(TK_List_LT(CK_ID).B_Name_LT.Trim, TK_List_LT(CK_ID).E_SL_LT, ox, (y + oy) / 2)
        ' This bottom line starts at ox, not at ox + 150, so it also closes the name column. The
        ' next element draws no top line of its own and starts from this one.
        Add_Line_LT(ox, y, ox + 1890, y, "LA.BT")
        ' Hands the bottom of this element back to the caller as the start of the next one.
        Current_Point = New Point3d(ox, y, 0)
    End Sub

End Module
