' Builds a reinforcement schedule in the active AutoCAD drawing from the shared TK_List table, in
' which CK rows head groups of TK rows. The Add_TK_Type64_Ex and Add_TK_Type65_Ex helpers total
' one row's length, count and weight and hand them to Add_TK_Ex, which inserts a "TH." block into
' model space and fills its attributes by tag. The lookup functions walk TK_List by index to link
' a TK row to its heading CK row and to count the rows under a heading. Draw_Thong_Ke inserts the
' title, draws one unit per CK row and adds the vertical border lines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports sxcad.MOL
Imports Autodesk.AutoCAD.Runtime
Imports System.Diagnostics.CodeAnalysis


Partial Module molThongKe
    '----------------------------------------------------------------------------------

    Public Sub Add_TK_Type64_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)
        ' These locals are never assigned, so they reach Add_TK_Ex as 0 and the matching
        ' attributes show 0.
        Dim L5, L6, L7, M, R As Integer
        Dim DT, TL As Integer
        Dim H, DAI As Decimal

        ' Total count is the per-unit quantity times CK_Num, e.g. SL1 = 2 and CK_Num = 3 give 6.
        Dim TK_SL As Integer = SL1 * CK_Num
        Dim DAI_TK As Integer = L1 + L2 + L3 + L4
        ' The raw sum of the four segments is passed through Hieu_Chinh_Chieu_Dai together with
        ' the diameter before any total is derived from it.
        DAI_TK = Hieu_Chinh_Chieu_Dai(DAI_TK, DK)
        Dim DT_TK As Decimal = (DAI_TK * TK_SL) / 1000
        ' Worked example: a length of 1000 and a count of 6 give DT_TK = 6000 / 1000 = 6; with DK
        ' = 10, TL_Tk = 100 * 0.006165376 * 6 ≈ 3.699.
        Dim TL_Tk As Decimal = DK ^ 2 * 0.006165376 * DT_TK

        ' Arguments are positional: the zero locals DT and TL fill the D and H slots, DAI_TK goes
        ' to DAI, TK_SL to SLA, DT_TK to DT and TL_Tk to TL.
        Add_TK_Ex(X, Y, 64, SH, L1, L2, L3, L4, L5, L6, L7, M, R, DT, TL, DK, DAI_TK, SL1, TK_SL, DT_TK, TL_Tk)
    End Sub
    Public Sub Add_TK_Type65_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim L5, L6, L7, R As Integer
        Dim DT, TL As Integer
        Dim H, DAI As Decimal

        Dim TK_SL As Integer = SL1 * CK_Num
        ' Type 65 differs from type 64 only in that M is added to the length and passed on, so the
        ' M attribute is filled.
        Dim DAI_TK As Integer = L1 + L2 + L3 + L4 + M
        DAI_TK = Hieu_Chinh_Chieu_Dai(DAI_TK, DK)
        Dim DT_TK As Decimal = (DAI_TK * TK_SL) / 1000
        Dim TL_Tk As Decimal = DK ^ 2 * 0.006165376 * DT_TK

        Add_TK_Ex(X, Y, 65, SH, L1, L2, L3, L4, L5, L6, L7, M, R, DT, TL, DK, DAI_TK, SL1, TK_SL, DT_TK, TL_Tk)
    End Sub

    Public Sub Add_TK_Ex(ByVal X, ByVal Y, ByVal tkID, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal M, ByVal R, ByVal D, ByVal H, ByVal DK, ByVal DAI, ByVal SL1, ByVal SLA, ByVal DT, ByVal TL)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' The reference and all its attribute references are created and committed in this single
        ' transaction.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim myBlockTableRecord As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            'Chèn thép đai
            Dim BlkID As ObjectId = bt("TH." & (tkID + 1).ToString().Trim())
            ' The definition was looked up as "TH." plus tkID + 1, so type 64 inserts block TH.65;
            ' that block must already exist in the drawing's block table.
            Dim blkRef As New BlockReference(New Point3d(X, Y, 0), BlkID)
            blkRef.Layer = LA_TEXT()
            myBlockTableRecord.AppendEntity(blkRef)

            'chinh sua attribute
            Dim blkrec As BlockTableRecord
            blkrec = tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite)
            ' Each attribute definition in the block definition yields one attribute reference,
            ' placed with the inserted reference's transform.
            For Each objID As ObjectId In blkrec
                Dim ent As Entity = tr.GetObject(objID, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As AttributeDefinition = ent
                    Dim attRef As New AttributeReference()
                    attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)

                    ' Tags that match none of these tests keep the definition's default text; the
                    ' matching values are converted to strings on assignment.
                    If attRef.Tag = "SH" Then attRef.TextString = SH
                    If attRef.Tag = "L1" Then attRef.TextString = L1
                    If attRef.Tag = "L2" Then attRef.TextString = L2
                    If attRef.Tag = "L3" Then attRef.TextString = L3
                    If attRef.Tag = "L4" Then attRef.TextString = L4
                    If attRef.Tag = "L5" Then attRef.TextString = L5
                    If attRef.Tag = "L6" Then attRef.TextString = L6
                    If attRef.Tag = "L7" Then attRef.TextString = L7
                    If attRef.Tag = "M" Then attRef.TextString = M
                    If attRef.Tag = "R" Then attRef.TextString = R
                    If attRef.Tag = "D" Then attRef.TextString = D
                    If attRef.Tag = "H" Then attRef.TextString = H
                    If attRef.Tag = "DK" Then attRef.TextString = DK
                    If attRef.Tag = "DAI" Then attRef.TextString = DAI
                    If attRef.Tag = "SL1" Then attRef.TextString = SL1
                    If attRef.Tag = "SLA" Then attRef.TextString = SLA
                    ' Only the length and weight totals are rounded, to one decimal place.
                    If attRef.Tag = "DT" Then attRef.TextString = Round(DT, 1)
                    If attRef.Tag = "TL" Then attRef.TextString = Round(TL, 1)

                    blkRef.AttributeCollection.AppendAttribute(attRef)
                    ' Every attribute reference is appended to the block reference and registered
                    ' with the transaction before the reference itself is.
                    tr.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next

            tr.AddNewlyCreatedDBObject(blkRef, True)
            tr.Commit()
        End Using
    End Sub
    'lấy giá trị trọng lượng cho 1 loại  cốt thép đai
    Public Function Get_TK_TL(ByVal TK_ID As Integer)
        ' Despite its comment, this returns a length total picked by C_Type from the row's segment
        ' fields; the diameter B is read but not used in any formula.
        Dim C As Decimal
        Dim B, D, E, F, Ha, J, K, L, M, R As Decimal
        Dim Rx, D2, H2 As Decimal

        B = TK_List(TK_ID).D_Fi
        D = TK_List(TK_ID).F_L1
        E = TK_List(TK_ID).G_L2
        F = TK_List(TK_ID).H_L3
        Ha = TK_List(TK_ID).I_L4
        J = TK_List(TK_ID).J_L5
        K = TK_List(TK_ID).K_L6
        L = TK_List(TK_ID).L_L7
        M = TK_List(TK_ID).M_M
        R = TK_List(TK_ID).N_R
        D2 = TK_List(TK_ID).P_D
        H2 = TK_List(TK_ID).Q_H

        ' Example: type 13 with D = 300, E = 200 and M = 50 gives 600 + 400 + 100 = 1100; any type
        ' not listed leaves C at 0.
        Select Case TK_List(TK_ID).C_Type
            Case 1
                C = E
            Case 3
                C = E + 2 * M
            Case 5
                C = D + E
            Case 8
                C = D + E + F
            Case 12
                C = D + 2 * E + 2 * M
            Case 13
                C = 2 * D + 2 * E + 2 * M
            Case 15
                C = PI * D2 + 2 * M
            Case 16
                C = D + E + F
            Case 17
                C = D + E
            Case 20
                C = D + E + F
            Case 21
                C = D + E + 2 * F + Ha + J
            Case 23
                C = D + E + F + Ha
            Case 24
                C = D + E + F + Ha
            Case 27
                C = 2 * D + 2 * E + F
            Case 29
                C = 4 * D + 2 * M
            Case 37
                C = 2 * D + 2 * E + F
            Case 38
                C = D + E + F
            Case 40
                C = 2 * D + 2 * E + PI * R
        End Select

        Return C
    End Function

    Public Function GET_TK_SLCK(ByVal TK_ID As Integer)
        Dim Ss As Integer
        Dim j As Integer
        ' Walks backward from TK_ID, starting with TK_ID itself, to find the closest CK row at or
        ' before it; the count E_SL of that heading is returned.
        For j = TK_ID To 1 Step -1
            If TK_List(j).A_Symbol = SYS_ID_TK_SYMBOL_01_CK Then
                Ss = j
                Exit For
            End If
        Next
        ' If no CK row is found, Ss stays 0, so entry 0 of TK_List is read.
        Return TK_List(Ss).E_SL
    End Function

    Public Function GET_CK_SLTK(ByVal CK_ID) As Integer
        GET_CK_SLTK = 0
        Dim i
        ' Counts TK rows after CK_ID until the next CK row or TK_Num. For example, CK at 3, TK at
        ' 4 and 5, and CK at 6 gives 2.
        For i = CK_ID + 1 To TK_Num Step 1
            If TK_List(i).A_Symbol = SYS_ID_TK_SYMBOL_02_TK Then GET_CK_SLTK = GET_CK_SLTK + 1
            If TK_List(i).A_Symbol = SYS_ID_TK_SYMBOL_01_CK Then
                Exit For
            End If
        Next
    End Function

    Public Sub Draw_Thong_Ke(ByVal insPoint As Point3d)
        Insert_TK_Title(insPoint)
        Dim newPoint As Point3d

        ' Drawing starts one title height below the insertion point.
        newPoint = New Point3d(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHT, 0)
        For i = 1 To TK_Num
            ' Each CK row is drawn as a unit at newPoint; the rows under it are not visited
            ' directly by this loop.
            If TK_List(i).A_Symbol = SYS_ID_TK_SYMBOL_01_CK Then Call Draw_TK_Unit(i, newPoint)
        Next
        ' Vertical border lines at x offsets 0, 150 and 1890 run from just under the title down to
        ' the Y held by newPoint after the loop.
        Add_Line(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHT, insPoint.X, newPoint.Y, LA_BT())
        Add_Line(insPoint.X + 150, insPoint.Y - SYS_TK_TITLE_HEIGHT, insPoint.X + 150, newPoint.Y, LA_BT())
        Add_Line(insPoint.X + 1890, insPoint.Y - SYS_TK_TITLE_HEIGHT, insPoint.X + 1890, newPoint.Y, LA_BT())
    End Sub

End Module
