' Inserts attributed block references into the active drawing's model space as table rows, and
' answers queries over the shared TK_List2 rows numbered 1 to TK_Num2. Each Add_TK_TypeNN_Ex sums
' its segment lengths and passes the sum through Hieu_Chinh_Chieu_Dai. It then derives a total
' count and two products and hands everything to Add_TK_Ex, which picks a block by type id and
' fills its attributes by tag. In TK_List2, a row with A_Symbol 1 opens a group and the rows with
' A_Symbol 2 after it belong to that group. Draw_Thong_Ke2 visits each group-opening row and
' collects what Draw_TK_Unit returns.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Partial Module molThongKe2
    ''' <summary>
    ''' The lengths this type does not take stay Integer zeros, so their attributes show "0".
    ''' Arguments go to Add_TK_Ex by position, so xL1 fills DAI, SL2 fills SLA, xTL fills DT and xDT
    ''' fills TL. Example: L1=1000, L2=500, SL1=2, CK_Num=3 gives SL2=6 and a sum of 1500 before
    ''' Hieu_Chinh_Chieu_Dai.
    ''' </summary>
    Public Sub Add_TK_Type59_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim L3, L4, L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        ' The "/" operator yields a Double, so the fraction survives into the Decimal. Example: if
        ' the adjusted xL1 stays 1500, then 1500*6/1000 = 9.
        Dim xTL As Decimal = xL1 * SL2 / 1000
        ' The fixed factor scales DK squared by the scaled length. Example: DK=10, xTL=9 gives
        ' 100*0.006165376*9 = 5.5488.
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 59, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    ''' <summary>
    ''' Same steps as type 59; only the id passed on differs, so the block chosen differs.
    ''' </summary>
    Public Sub Add_TK_Type60_Ex(X, Y, SH, L1, L2, DK, SL1, CK_Num)
        Dim L3, L4, L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 60, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    ''' <summary>
    ''' Three segments are summed here. Types 62 and 63 below repeat this body and differ only in
    ''' the id they pass.
    ''' </summary>
    Public Sub Add_TK_Type61_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim L4, L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2 + L3
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 61, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    Public Sub Add_TK_Type62_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)

        Dim L4, L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2 + L3
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 62, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    Public Sub Add_TK_Type63_Ex(X, Y, SH, L1, L2, L3, DK, SL1, CK_Num)
        Dim L4, L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2 + L3
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 63, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    ''' <summary>
    ''' Four segments are summed. L5 to L7 and the shape fields stay 0.
    ''' </summary>
    Public Sub Add_TK_Type64_Ex(X, Y, SH, L1, L2, L3, L4, DK, SL1, CK_Num)
        Dim L5, L6, L7, M, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2 + L3 + L4
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 64, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub
    ''' <summary>
    ''' M is counted in the length sum and is also written to the M attribute.
    ''' </summary>
    Public Sub Add_TK_Type65_Ex(X, Y, SH, L1, L2, L3, L4, M, DK, SL1, CK_Num)
        Dim L5, L6, L7, R, D, H As Integer
        Dim SL2 As Integer = SL1 * CK_Num
        Dim xL1 As Integer = L1 + L2 + L3 + L4 + M
        xL1 = Hieu_Chinh_Chieu_Dai(xL1, DK)
        Dim xTL As Decimal = xL1 * SL2 / 1000
        Dim xDT As Decimal = DK ^ 2 * 0.006165376 * xTL
        Add_TK_Ex(X, Y, 65, SH, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, DK, xL1, SL1, SL2, xTL, xDT)
    End Sub

    ''' <summary>
    ''' Every value except X, Y, tkID, SH, L1 and L2 defaults to 0. The whole insertion happens in
    ''' one transaction on the active document's database.
    ''' </summary>
    Public Sub Add_TK_Ex(X, Y, tkID, SH, L1, L2, Optional L3 = 0, Optional L4 = 0, Optional L5 = 0, Optional L6 = 0, Optional L7 = 0, Optional M = 0, Optional R = 0, Optional D = 0, Optional H = 0, Optional DK = 0, Optional DAI = 0, Optional SL1 = 0, Optional SLA = 0, Optional DT = 0, Optional TL = 0)
        Dim acadPrefDB As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acadPrefCurrentDB As Database = acadPrefDB.Database
        Using tr As Transaction = acadPrefCurrentDB.TransactionManager.StartTransaction()
            Dim BT As BlockTable = tr.GetObject(acadPrefCurrentDB.BlockTableId, OpenMode.ForRead)
            Dim BTR As BlockTableRecord = tr.GetObject(BT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim BlockId As ObjectId
            ' The block name is "TH." plus tkID+1, so type 59 looks up "TH.60". If that name is
            ' not in the block table, the indexer throws before Commit and the Using block
            ' discards the transaction.
            BlockId = BT("TH." & (tkID + 1).ToString.Trim)
            Dim GoldenBlockIDBlockReference = New BlockReference(New Point3d(X, Y, 0), BlockId)
            GoldenBlockIDBlockReference.Layer = LA_TEXT()
            BTR.AppendEntity(GoldenBlockIDBlockReference)
            Dim btrGoldenBlock As BlockTableRecord = tr.GetObject(GoldenBlockIDBlockReference.BlockTableRecord, OpenMode.ForWrite)
            ' Only attribute definitions in the referenced block's definition become attribute
            ' references. Other entities are left as they are.
            For Each objID As ObjectId In btrGoldenBlock
                Dim ent As Entity = tr.GetObject(objID, OpenMode.ForWrite)
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim templateAttDef As AttributeDefinition = ent
                    Dim acAttRef As AttributeReference = New AttributeReference()
                    ' The reference takes its position and default text from the definition,
                    ' placed by the block's transform. A tag with no match below keeps the
                    ' definition's default text.
                    acAttRef.SetAttributeFromBlock(templateAttDef, GoldenBlockIDBlockReference.BlockTransform)
                    If acAttRef.Tag = "SH" Then acAttRef.TextString = SH
                    If acAttRef.Tag = "L1" Then acAttRef.TextString = L1
                    If acAttRef.Tag = "L2" Then acAttRef.TextString = L2
                    If acAttRef.Tag = "L3" Then acAttRef.TextString = L3
                    If acAttRef.Tag = "L4" Then acAttRef.TextString = L4
                    If acAttRef.Tag = "L5" Then acAttRef.TextString = L5
                    If acAttRef.Tag = "L6" Then acAttRef.TextString = L6
                    If acAttRef.Tag = "L7" Then acAttRef.TextString = L7
                    If acAttRef.Tag = "M" Then acAttRef.TextString = M
                    If acAttRef.Tag = "R" Then acAttRef.TextString = R
                    If acAttRef.Tag = "D" Then acAttRef.TextString = D
                    If acAttRef.Tag = "H" Then acAttRef.TextString = H
                    If acAttRef.Tag = "DK" Then acAttRef.TextString = DK
                    If acAttRef.Tag = "DAI" Then acAttRef.TextString = DAI
                    If acAttRef.Tag = "SL1" Then acAttRef.TextString = SL1
                    If acAttRef.Tag = "SLA" Then acAttRef.TextString = SLA
                    ' DT and TL are rounded to two places with banker's rounding before being
                    ' shown. Example: 5.5488 shows as "5.55".
                    If acAttRef.Tag = "DT" Then acAttRef.TextString = Math.Round(DT, 2)
                    If acAttRef.Tag = "TL" Then acAttRef.TextString = Math.Round(TL, 2)
                    GoldenBlockIDBlockReference.AttributeCollection.AppendAttribute(acAttRef)
                    tr.AddNewlyCreatedDBObject(acAttRef, True)
                End If
            Next
            ' The reference is registered with the transaction after its attributes are attached.
            ' Commit then makes the whole row permanent at once.
            tr.AddNewlyCreatedDBObject(GoldenBlockIDBlockReference, True)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Reads row TK_ID of TK_List2, converts its length fields to Decimal and returns a total
    ''' length chosen by the row's C_Type. The result is returned untyped.
    ''' </summary>
    Public Function Get_TK_TL(TK_ID As Integer)
        Dim D1, L1, L2, L3, L4, L5, L6, L7, M, R, P, H As Decimal
        D1 = Convert.ToDecimal(TK_List2(TK_ID).D_Fi) 'MP
        L1 = Convert.ToDecimal(TK_List2(TK_ID).F_L1)  'L1
        L2 = Convert.ToDecimal(TK_List2(TK_ID).G_L2)  'L2
        L3 = Convert.ToDecimal(TK_List2(TK_ID).H_L3)  'L3
        L4 = Convert.ToDecimal(TK_List2(TK_ID).I_L4)  'L4
        L5 = Convert.ToDecimal(TK_List2(TK_ID).J_L5)  'L5
        L6 = Convert.ToDecimal(TK_List2(TK_ID).K_L6)  'L6
        L7 = Convert.ToDecimal(TK_List2(TK_ID).L_L7)  'L7
        M = Convert.ToDecimal(TK_List2(TK_ID).M_M)    'M
        R = Convert.ToDecimal(TK_List2(TK_ID).N_R)    'R
        P = Convert.ToDecimal(TK_List2(TK_ID).P_D)    'D
        H = Convert.ToDecimal(TK_List2(TK_ID).Q_H)    'H
        Dim VL As Decimal
        ' Each case sums segments, some doubled. Example: type 13 with L1=200, L2=300, M=50 gives
        ' 400+600+100 = 1100.
        Select Case TK_List2(TK_ID).C_Type
            Case 1
                VL = L2
            Case 3
                VL = L2 + 2 * M
            Case 5
                VL = L1 + L2
            Case 8
                VL = L1 + L2 + L3
            Case 12
                VL = L1 + 2 * L2 + 2 * M
            Case 13
                VL = 2 * L1 + 2 * L2 + 2 * M
            Case 15
                ' Types 15 and 40 include an arc term, π times P or π times R. Example: P=100,
                ' M=50 gives about 314.16+100 = 414.16.
                VL = Math.PI * P + 2 * M
            Case 16
                VL = L1 + L2 + L3
            Case 17
                VL = L1 + L2
            Case 20
                VL = L1 + L2 + L3
            Case 21
                VL = L1 + L2 + 2 * L3 + L4 + L5
            Case 23
                VL = L1 + L2 + L3 + L4
            Case 24
                VL = L1 + L2 + L3 + L4
            Case 27
                VL = 2 * L1 + 2 * L2 + L3
            Case 29
                VL = 4 * L1 + 2 * M
            Case 37
                VL = 2 * L1 + 2 * L2 + L3
            Case 38
                VL = L1 + L2 + L3
            Case 40
                VL = 2 * L1 + 2 * L2 + Math.PI * R
            ' These listed types and any other type assign nothing, so the function returns 0 for
            ' them.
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

            Case Else

        End Select
        Get_TK_TL = VL
    End Function
    ''' <summary>
    ''' Scans backward from TK_ID itself down to row 1 for the nearest row with A_Symbol 1, then
    ''' returns that row's E_SL.
    ''' </summary>
    Public Function GET_TK_SLCK(TK_ID As Integer)
        Dim CK_ID As Integer
        For n = TK_ID To 1 Step -1
            If TK_List2(n).A_Symbol = 1 Then
                CK_ID = n
                Exit For
            End If
        Next
        ' If no row with A_Symbol 1 is found, CK_ID stays 0 and row 0's E_SL is read.
        GET_TK_SLCK = TK_List2(CK_ID).E_SL
    End Function
    ''' <summary>
    ''' Counts A_Symbol 2 rows after CK_ID, stopping at the next A_Symbol 1 row or at TK_Num2.
    ''' Example: rows 3 to 6 with symbols 1,2,2,1 give 2 for CK_ID=3.
    ''' </summary>
    Public Function GET_CK_SLTK(CK_ID) As Integer
        Dim result As Integer = 0
        For n = CK_ID + 1 To TK_Num2 Step 1
            If TK_List2(n).A_Symbol = 2 Then result += 1
            If TK_List2(n).A_Symbol = 1 Then
                Exit For
            End If
        Next
        GET_CK_SLTK = result
    End Function

    ''' <summary>
    ''' Each row with A_Symbol 1 is passed to Draw_TK_Unit. A non-Nothing list it returns is
    ''' appended to ck.Steels in row order.
    ''' </summary>
    Public Sub Draw_Thong_Ke2(insPoint As Point3d, ck As Mat_Bang_Dam.CauKienInfor)
        ' Every group receives the same point, 350 units below insPoint.
        Dim insPoint1 As Point3d = New Point3d(insPoint.X, insPoint.Y - 350, 0)
        For n = 1 To TK_Num2
            If TK_List2(n).A_Symbol = 1 Then
                Dim lstSteel As List(Of Mat_Bang_Dam.SteelInfor) = Draw_TK_Unit(n, insPoint1)
                If lstSteel IsNot Nothing Then
                    ck.Steels.AddRange(lstSteel)
                End If
            End If
        Next
    End Sub
End Module
