' Builds a reinforcement schedule in the active AutoCAD drawing. It writes beam labels and a title
' block into model space, and for each bar shape it computes a cut length, total length and mass,
' then hands one row to Add_TK_Ex. Each Add_TK_TypeN_Ex sums the shape's segments and hooks into a
' developed length. It adds lap length through Hieu_Chinh_Chieu_Dai when that length exceeds
' 11700, then scales by bars per element times element count. Each drawing routine opens and
' commits its own transaction on the model space record.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.mdl_ve
Imports sxcad.mdlCCrack

Partial Module molThongKe

    Public TK_Num As Integer
    Public Const SYS_TK_TITLE_HEIGHT As Integer = 350
    Public Const SYS_TK_ROW_HEIGHT As Integer = 90
    ''' <summary>
    ''' Fixed array of 5001 Thong_Ke_Info slots, indices 0 to 5000.
    ''' </summary>
    Public TK_List(5000) As Thong_Ke_Info

    Public Const SYS_ID_TK_SYMBOL_01_CK As Integer = 1
    Public Const SYS_ID_TK_SYMBOL_02_TK As Integer = 2

    ''' <summary>
    ''' Writes two vertical labels beside a schedule row: the beam name and the element count.
    ''' </summary>
    Sub Add_CK_Name(CK_Name, CK_Num, Xo, Y)
        Dim st As DBText
        Dim Style As TextStyleTable
        Dim acBlkT As BlockTable
        Dim acBlkTR As BlockTableRecord

        Dim T1x As Double = 0
        Dim T1y As Double = 0
        Dim Text_Height = 35

        Call A1B2C3()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acdb As Database = doc.Database
        Using acT = acdb.TransactionManager.StartTransaction
            acBlkT = acT.GetObject(acdb.BlockTableId, OpenMode.ForRead)
            acBlkTR = acT.GetObject(acBlkT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Style = acT.GetObject(acdb.TextStyleTableId, OpenMode.ForRead)
            st = New DBText
            st.SetDatabaseDefaults()
            ' Position is left at the origin because TextCenter alignment makes AutoCAD place the
            ' text by AlignmentPoint; the pi/2 rotation makes it read bottom to top.
            st.Position = New Geometry.Point3d(T1x, T1y, 0)
            st.Rotation = Math.PI / 2
            st.Height = Text_Height
            st.TextString = "(" & "DẦM: " & CK_Name & ")"
            st.HorizontalMode = TextHorizontalMode.TextCenter
            ' The offsets 70 and 120 from Xo put the name and count labels side by side, both
            ' centred on Y.
            st.AlignmentPoint = New Geometry.Point3d(Xo + 70, Y, 0)
            st.Layer = LA_TEXT()
            SET_TEXT_STYLE(st, Style("STEXT"))
            st.WidthFactor = 0.7
            acBlkTR.AppendEntity(st)
            acT.AddNewlyCreatedDBObject(st, True)

            Dim st1 As DBText
            st1 = New DBText
            st1.SetDatabaseDefaults()
            st1.Position = New Geometry.Point3d(T1x, T1y, 0)
            st1.Rotation = Math.PI / 2
            st1.Height = Text_Height - 10
            st1.TextString = "(" & "SL: " & CK_Num & ")"
            st1.HorizontalMode = TextHorizontalMode.TextCenter
            st1.AlignmentPoint = New Geometry.Point3d(Xo + 120, Y, 0)
            st1.Layer = LA_TEXT()
            SET_TEXT_STYLE(st1, Style("STEXT"))
            st1.WidthFactor = 0.7
            st1.ColorIndex = 7
            acBlkTR.AppendEntity(st1)
            acT.AddNewlyCreatedDBObject(st1, True)
            acT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds lap length to bars longer than one 11700 stock length. The lap is
    ''' SYS_TK_Chieu_dai_noi_chong times the diameter, and each extra stock bar adds 11700 minus the
    ''' lap of net length. With a lap of 700 and tL 23000, the joint count is Int(22299 / 11000) =
    ''' 2, so the result is 24400. The minus 1 stops an exact fit from gaining a joint: 22700 gives
    ''' Int(21999 / 11000) = 1.
    ''' </summary>
    Function Hieu_Chinh_Chieu_Dai(tL As Decimal, tD As Decimal)
        Dim ND As Decimal
        Dim SL As Decimal
        Dim ChieuDaiNoi As Decimal

        ' Lengths up to 11700, including zero or negative ones, come back unchanged with no lap.
        If tL <= 11700 Then
            Return tL
        End If

        ' Xac dinh chieu dai noi chong
        ChieuDaiNoi = SYS_TK_Chieu_dai_noi_chong * tD

        ' Xac dinh so doan da phan (11700 mm)
        ND = Int((tL - ChieuDaiNoi - 1) / (11700 - ChieuDaiNoi))

        ' Xac dinh tong chieu dai noi
        SL = ChieuDaiNoi * ND

        ' The return type is undeclared, so the Decimal result is rounded wherever callers store
        ' it in an Integer.
        Return tL + SL
    End Function
    ''' <summary>
    ''' Hook length by bar diameter: up to 6 gives 50, 7 to 8 gives 60, 9 to 10 gives 80, 11 and up
    ''' gives 100. Every Integer falls into exactly one branch, so the Nothing start value is always
    ''' overwritten.
    ''' </summary>
    Function Get_M(DK As Integer) As Integer
        ' Quy dinh chieu dai cac M liên kết thép
        Get_M = Nothing
        If DK <= 6 Then Get_M = 50
        If DK = 8 Or DK = 7 Then Get_M = 60
        If DK = 10 Or DK = 9 Then Get_M = 80
        If DK >= 11 Then Get_M = 100
    End Function
    ''' <summary>
    ''' Scales the squared diameter by a fixed coefficient; Fi 10 gives 0.6165376. The
    ''' Add_TK_TypeN_Ex routines repeat this coefficient inline, so any change must be made there
    ''' too.
    ''' </summary>
    Function Fi_To_Mass(Fi) As Decimal
        Return (Fi ^ 2) * 0.006165376
    End Function

    ''' <summary>
    ''' Inserts the block named TIEUDE.BTKD at insPoint and leaves only its exploded contents in
    ''' model space.
    ''' </summary>
    Sub Insert_TK_Title(insPoint As Point3d)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acdb As Database = doc.Database

        Using acT = acdb.TransactionManager.StartTransaction
            Dim acBlkT As BlockTable = acT.GetObject(acdb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTR As BlockTableRecord = acT.GetObject(acBlkT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim objectID As ObjectId = acBlkT.Item("TIEUDE.BTKD")
            Dim blkRef As New BlockReference(insPoint, objectID)
            blkRef.Layer = LA_TEXT()
            acBlkTR.AppendEntity(blkRef)
            acT.AddNewlyCreatedDBObject(blkRef, True)
            ' The reference must already be appended to the database before ExplodeToOwnerSpace,
            ' and it is erased afterwards so that only the exploded copies remain.
            blkRef.ExplodeToOwnerSpace()
            blkRef.Erase()
            acT.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Straight bar: the developed length is L2 alone, with no hooks.
    ''' </summary>
    Sub Add_TK_Type1_Ex(X, Y, SH, L2, DK, SL1, CK_Num)
        ' Total bar count is bars per element times element count; for example, 4 per element
        ' times 3 elements gives 12.
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, M2, N1, K1, F1, M3, N2, K2, F2, M4 As Integer
        Dim C_Dai As Integer = L2
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim M As Decimal
        ' The Integer target rounds the lap-corrected length to whole units.
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        ' Millimetres times count divided by 1000 gives total metres.
        TL = C_Dai_HC * SoCK / 1000
        M = DK ^ 2 * 0.006165376 * TL

        ' Unassigned Integer locals pass 0. Across all types, argument slots 5 to 7 carry L1, L2
        ' and L3 when present, and slot 12 carries M.
        Add_TK_Ex(X, Y, 1, SH, M1, L2, M2, N1, K1, F1, M3, N2, K2, F2, M4, DK, C_Dai_HC, SL1, SoCK, TL, M)
    End Sub

    ''' <summary>
    ''' Bar with a hook at both ends: L2 plus 2 times M. With L2 3000, M 100, SL1 4, CK_Num 3 and DK
    ''' 16, the length is 3200, giving 12 bars, 38.4 m and about 60.6 in mass.
    ''' </summary>
    Sub Add_TK_Type2_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, F2 As Integer
        Dim C_Dai As Integer = L2 + 2 * M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal

        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL


        Add_TK_Ex(X, Y, 2, SH, M1, L2, C_Dai_C1, N1, K1, F1, M3, M, N2, K2, F2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Same calculation as type 2; only the type code 3 passed on differs.
    ''' </summary>
    Sub Add_TK_Type3_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, F2 As Integer
        Dim C_Dai As Integer = L2 + 2 * M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL


        Add_TK_Ex(X, Y, 3, SH, M1, L2, C_Dai_C1, N1, K1, F1, M3, M, N2, K2, F2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Same calculation as type 2; only the type code 4 passed on differs.
    ''' </summary>
    Sub Add_TK_Type4_Ex(X, Y, SH, L2, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, F2 As Integer
        Dim C_Dai As Integer = L2 + 2 * M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 4, SH, M1, L2, C_Dai_C1, N1, K1, F1, M3, M, N2, K2, F2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Two-segment bar with no hook: L1 plus L2.
    ''' </summary>
    Sub Add_TK_Type5_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, F2 As Integer
        Dim C_Dai As Integer = L1 + L2
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 5, SH, L1, L2, M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, F2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Two segments plus one hook: L1 plus L2 plus M.
    ''' </summary>
    Sub Add_TK_Type6_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2 As Integer
        Dim C_Dai As Integer = L1 + L2 + M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 6, SH, L1, L2, M1, C_Dai_C1, N1, K1, F1, M, M3, N2, K2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Two segments plus two hooks: L1 plus L2 plus 2 times M.
    ''' </summary>
    Sub Add_TK_Type7_Ex(X, Y, SH, L1, L2, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2 As Integer
        Dim C_Dai As Integer = L1 + L2 + 2 * M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 7, SH, L1, L2, M1, C_Dai_C1, N1, K1, F1, M, M3, N2, K2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Three-segment bar with no hook: L1 plus L2 plus L3.
    ''' </summary>
    Sub Add_TK_Type8_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2 As Integer
        Dim C_Dai As Integer = L1 + L2 + L3
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 8, SH, L1, L2, L3, M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Identical to type 8 apart from the type code 9.
    ''' </summary>
    Sub Add_TK_Type9_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2, K2 As Integer
        Dim C_Dai As Integer = L1 + L2 + L3
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 9, SH, L1, L2, L3, M1, C_Dai_C1, N1, K1, F1, M3, N2, K2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub
    ''' <summary>
    ''' Three segments plus one hook: L1 plus L2 plus L3 plus M.
    ''' </summary>
    Sub Add_TK_Type10_Ex(X, Y, SH, L1, L2, L3, M, DK, SL1, CK_Num)
        Dim SoCK As Integer = SL1 * CK_Num
        Dim M1, C_Dai_C1, N1, K1, F1, M3, N2 As Integer
        Dim C_Dai As Integer = L1 + L2 + L3 + M
        Dim C_Dai_HC As Integer
        Dim TL As Decimal
        Dim PL As Decimal
        C_Dai_HC = Hieu_Chinh_Chieu_Dai(C_Dai, DK)
        TL = C_Dai_HC * SoCK / 1000
        PL = DK ^ 2 * 0.006165376 * TL

        Add_TK_Ex(X, Y, 10, SH, L1, L2, L3, M1, C_Dai_C1, N1, K1, M, F1, M3, N2, DK, C_Dai_HC, SL1, SoCK, TL, PL)
    End Sub

End Module
