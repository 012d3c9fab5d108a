' Builds a column rebar schedule table in the active AutoCAD drawing from the shared array
' TK_Listc. Its entries 1 to TK_Numc form a flat list in which each member header (A_Symbol = 1)
' is followed by its bar rows (A_Symbol = 2). Draw_Thong_Kec inserts the title block and hands
' each header to Draw_TK_Unit, which picks an Add_TK_TypeN_Ex routine for every row's shape type.
' That routine works out the lap-adjusted developed length, bar count, total length and mass, and
' passes them to Add_TK_Ex, which inserts a TH.n block with filled attributes. Draw_TK_Unit moves
' a shared insertion point down row by row, and the outer frame is drawn after all units; every
' drawing routine commits its own transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports vallavan.MODULE_MdiMain
Imports Autodesk_AutoCAD_Lybrary
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Ve_Cot
Module Thong_ke_thep_cot
    ''' <summary>
    ''' One record of the schedule list. A header record carries the member name in B_Name and the
    ''' member count in E_SL. A row record carries the bar mark name, shape type, diameter, bars per
    ''' member and the shape dimensions. All numeric fields are Integers, so dimensions are whole
    ''' units.
    ''' </summary>
    Public Structure Thong_Ke_Infoc
        Dim A_Symbol As Integer
        ''' <summary>
        ''' VBFixedString fixes the length at 20 characters only for Visual Basic file input and
        ''' output; in memory the string keeps its own length, and the drawing code trims it before
        ''' use.
        ''' </summary>
        <VBFixedString(20)> Dim B_Name As String

        ''' <summary>
        ''' Shape type number. It selects the length formula in Get_TK_TL, the Add_TK_TypeN_Ex
        ''' routine in Draw_TK_Unit and, through Add_TK_Ex, the block named TH. followed by the type
        ''' plus one.
        ''' </summary>
        Dim C_Type As Integer
        ''' <summary>
        ''' Bar diameter; it is squared for mass per length and also sets the lap length in
        ''' Hieu_Chinh_Chieu_Daic.
        ''' </summary>
        Dim D_Fi As Integer
        ''' <summary>
        ''' On a header this is the number of identical members; on a row it is the number of bars
        ''' in one member. Draw_TK_Unit and the row routines multiply the two to get the total bar
        ''' count.
        ''' </summary>
        Dim E_SL As Integer
        ''' <summary>
        ''' F_L1 to L_L7 are segment lengths copied into attribute tags L1 to L7; each shape type
        ''' reads only the ones its formula needs.
        ''' </summary>
        Dim F_L1 As Integer
        Dim G_L2 As Integer
        Dim H_L3 As Integer
        Dim I_L4 As Integer
        Dim J_L5 As Integer
        Dim K_L6 As Integer
        Dim L_L7 As Integer
        ''' <summary>
        ''' M_M, N_R, P_D and Q_H fill the attribute tags M, R, D and H. P_D enters the length of
        ''' type 15 and N_R that of type 40 as 3.14 times the value, while Q_H is only passed
        ''' through for type 29.
        ''' </summary>
        Dim M_M As Integer
        Dim N_R As Integer
        Dim P_D As Integer
        Dim Q_H As Integer

    End Structure
    ''' <summary>
    ''' Index of the last used record. Every loop over the list runs from 1 to this value, so slot 0
    ''' is not part of the list.
    ''' </summary>
    Public TK_Numc As Integer
    ''' <summary>
    ''' Fixed store of 1001 records, indexes 0 to 1000; the code fills and reads from index 1
    ''' upward.
    ''' </summary>
    Public TK_Listc(1000) As Thong_Ke_Infoc

    ''' <summary>
    ''' Vertical gap in drawing units between the table insertion point and the top of the first
    ''' member unit, left for the title block.
    ''' </summary>
    Public Const SYS_TK_TITLE_HEIGHTc = 350
    ''' <summary>
    ''' Height of one schedule row; types 29, 37 and 40 take two of these.
    ''' </summary>
    Public Const SYS_TK_ROW_HEIGHTc = 90
    ''' <summary>
    ''' Values of A_Symbol: 1 marks a member header and 2 a bar row. Records with any other value
    ''' are passed over by the counting and search loops.
    ''' </summary>
    Public Const SYS_ID_TK_SYMBOL_01_CKc = 1
    Public Const SYS_ID_TK_SYMBOL_02_TKc = 2

    ''' <summary>
    ''' Upper index used by Thong_Ke_Clear; it equals the upper bound of TK_Listc.
    ''' </summary>
    Public TK_Max_Sizec As Integer = 1000
    ''' <summary>
    ''' Writes the member name and its count as two vertical texts in the left column of a unit. Xo
    ''' is the table's left edge and Y the mid height of the unit, so both texts are centred on the
    ''' unit. The name sits 70 units and the count 120 units right of the edge, both inside the
    ''' 150-unit column that Draw_Thong_Kec closes with its line at X + 150.
    ''' </summary>
    Sub Add_CK_Namec(ByVal CK_Name, ByVal CK_Num, Xo, Y)

        ' Works on whichever document is active when the call is made.
        Dim ThisDrawing As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = ThisDrawing.Database

        ' Disposing the transaction without reaching Commit discards both texts, so a failure, for
        ' example a missing text style, leaves nothing behind.
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction

            ' Open the Block table for read

            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable

            ' Only the model space id is read from the block table here.
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Open the Block table record Model space for write

            Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

            acBlkTblRec = acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim acTextStyleTbl1 As Autodesk.AutoCAD.DatabaseServices.TextStyleTable

            ' The STEXT style must exist in this table, since it is looked up by name for both
            ' texts below.
            acTextStyleTbl1 = acTrans.GetObject(acCurDb.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)


            ' Define a DBText object

            Dim acDBText As Autodesk.AutoCAD.DatabaseServices.DBText = New Autodesk.AutoCAD.DatabaseServices.DBText

            ' Takes layer, colour and other settings from the drawing defaults before the explicit
            ' settings below override some of them.
            acDBText.SetDatabaseDefaults()

            ' With a centre horizontal mode AutoCAD places the text by its AlignmentPoint, set a
            ' few lines below, not by this position.
            acDBText.Position = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)

            ' 90 degrees converted to radians, so the text reads upward along the name column.
            acDBText.Rotation = 90 * (Math.PI / 180)

            ' Height 25 together with the 0.7 width factor keeps the rotated text narrow enough
            ' for the name column.
            acDBText.Height = 25


            ' CK_Name arrives untyped and already trimmed by Draw_TK_Unit.
            acDBText.TextString = CK_Name

            acDBText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter

            ' Align middle/center

            acDBText.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(Xo + 70, Y, 0)

            ' Set its layer property

            acDBText.Layer = LA_TEXT()


            ' Set its style

            SET_TEXT_STYLE(acDBText, acTextStyleTbl1("STEXT"))

            acDBText.WidthFactor = 0.7
            ' Add the DBText object to model space

            acBlkTblRec.AppendEntity(acDBText)

            ' Add the DBText object to the transaction

            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            Dim acDBText1 As Autodesk.AutoCAD.DatabaseServices.DBText = New Autodesk.AutoCAD.DatabaseServices.DBText

            acDBText1.SetDatabaseDefaults()

            acDBText1.Position = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)

            acDBText1.Rotation = 90 * (Math.PI / 180)

            acDBText1.Height = 25


            ' Str puts a leading space before a non-negative number, which Trim removes; a count
            ' of 4 gives (SL: 4).
            acDBText1.TextString = "(SL: " & Str(CK_Num).Trim & ")"

            acDBText1.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter

            ' Align middle/center

            acDBText1.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(Xo + 120, Y, 0)

            ' Set its layer property

            acDBText1.Layer = LA_TEXT()


            ' Set its style

            SET_TEXT_STYLE(acDBText1, acTextStyleTbl1("STEXT"))

            acDBText1.WidthFactor = 0.7
            ' Colour index 7 is set only on the count text; the name text keeps its default
            ' colour.
            acDBText1.ColorIndex = 7
            ' Add the DBText object to model space

            acBlkTblRec.AppendEntity(acDBText1)

            ' Add the DBText object to the transaction

            acTrans.AddNewlyCreatedDBObject(acDBText1, True)

            ' Save the changes and dispose of the transaction

            acTrans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Adds lap length to bars longer than 11700, the longest length the code leaves without laps.
    ''' The function has no declared return type, so each caller converts the Decimal result; the
    ''' Add_TK_TypeN_Ex routines store it in an Integer and Draw_TK_Unit in a Decimal.
    ''' </summary>
    Function Hieu_Chinh_Chieu_Daic(ByVal tL As Decimal, ByVal tD As Decimal)
        '' Chieu dai <=11700 ko noi
        If tL <= 11700 Then
            ' Lengths up to and including 11700 come back unchanged, and so do zero lengths from
            ' shape types without a formula.
            Hieu_Chinh_Chieu_Daic = tL
            Exit Function
        End If

        ' m is the lap length for diameter tD, taken as a multiple of the diameter.
        Dim m As Decimal = SYS_TK_Chieu_dai_noi_chongc * tD '  chieu_dai_noi_chong
        ' k counts laps: each extra bar covers 11700 minus one lap of new length. The minus 1
        ' keeps an exact fit from gaining a lap. Example, if m works out to 400: tL = 24000 gives
        ' Int(23599 / 11300) = 2, while tL = 23000 gives Int(22599 / 11300) = 1.
        Dim k As Decimal = Int((tL - m - 1) / (11700 - m)) '' So luong noi
        '' tinh chieu dai tham khao
        Dim a As Decimal = m * k
        ' Result is the plain length plus all laps; continuing the example, 24000 becomes 24800
        ' and 23000 becomes 23400.
        Hieu_Chinh_Chieu_Daic = tL + a
    End Function
    ''' <summary>
    ''' Maps a diameter to a fixed value: 50 up to 6, 60 for 7 and 8, 80 for 9 and 10, 100 from 11
    ''' up. The four ranges cover every Integer, so each input gets exactly one value.
    ''' </summary>
    Function Get_Mc(ByVal DK As Integer) As Integer
        If (DK <= 6) Then
            Get_Mc = 50
        End If
        If (DK = 8 Or DK = 7) Then
            Get_Mc = 60
        End If
        If (DK = 10 Or DK = 9) Then
            Get_Mc = 80
        End If
        If (DK >= 11) Then
            Get_Mc = 100
        End If

    End Function
    ''' <summary>
    ''' Mass per length factor for diameter Fi, the same expression the Add_TK_TypeN_Ex routines
    ''' write inline; Fi = 10 gives 0.6165376. Fi is untyped, so the power is taken in Double and
    ''' the result converted to Decimal.
    ''' </summary>
    Public Function Fi_To_Mass(ByVal Fi) As Decimal
        Fi_To_Mass = Fi ^ 2 * 0.006165376
    End Function
    ''' <summary>
    ''' Inserts the TIEUDE.BTKD block at insPoint on the text layer; the block must already be
    ''' defined in the drawing, and no attributes are filled. Draw_Thong_Kec calls it first and
    ''' starts the first unit SYS_TK_TITLE_HEIGHTc below this point.
    ''' </summary>
    Sub Insert_TK_Title(insPoint As Point3d)

        Dim ThisDrawing As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = ThisDrawing.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction

            ' Open the Block table for read

            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable

            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Open the Block table record Model space for write

            Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

            acBlkTblRec = acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Create Object ID inserted Block
            Dim myObjId_Block As ObjectId = acBlkTbl("TIEUDE.BTKD")


            ' INSERT BLOCK AUTOCAD 
            Dim acBlkRef As BlockReference = New BlockReference(insPoint, myObjId_Block)
            '' Set Layer
            acBlkRef.Layer = LA_TEXT()

            ' The reference is appended to model space before it is registered with the
            ' transaction, the order the AutoCAD API expects for a new entity.
            acBlkTblRec.AppendEntity(acBlkRef)

            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)


            ' Save the changes and dispose of the transaction

            acTrans.Commit()

        End Using
    End Sub

    ''' <summary>
    ''' Straight bar whose developed length is L2 alone. SLA is the bar count over all members, DT
    ''' the total length divided by 1000, and TL the mass, diameter squared times the mass factor
    ''' times DT. Example: L2 = 3000, DK = 16, SL1 = 4, CK_Num = 2 gives SLA = 8, DT = 24 and TL =
    ''' 1.578336 × 24 = 37.880064.
    ''' </summary>
    Sub Add_TK_Type1_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal DK, _
                 ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer = L2
        ' The lap adjustment changes only the length written to the DAI tag and used for DT; the
        ' L2 tag still shows the unadjusted value.
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        ' Xx is never assigned, so every attribute slot this shape does not use receives 0.
        Dim Xx As Integer
        ' Argument order follows Add_TK_Ex: after SH come L1 to L7, M, R, D and H, then DK, the
        ' adjusted length, SL1, SLA, DT and TL.
        Add_TK_Ex(X, Y, 1, SH, Xx, L2, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Adds an end piece of length M at both ends of L2. Types 2, 3 and 4 share this length and
    ''' differ only in the block they insert; L2 = 2000 with M = 150 gives 2300.
    ''' </summary>
    Sub Add_TK_Type2_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, _
     ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer = L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 2, SH, Xx, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Same length as type 2; the type number 3 makes Add_TK_Ex insert block TH.4.
    ''' </summary>
    Sub Add_TK_Type3_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, _
   ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer = L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 3, SH, Xx, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Same L2 + 2M length as types 2 and 3, inserted as block TH.5.
    ''' </summary>
    Sub Add_TK_Type4_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, _
      ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer = L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 4, SH, Xx, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Two-segment bar, L1 + L2; unlike types 1 to 4 it sends a real value to the L1 slot.
    ''' </summary>
    Sub Add_TK_Type5_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
 ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer = L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 5, SH, L1, L2, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L1 + L2 plus a single M. Example: 1000, 2000 and 150 give 3150, below 11700 so no lap is
    ''' added.
    ''' </summary>
    Sub Add_TK_Type6_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 6, SH, L1, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L1 + L2 with an M at both ends; M is also written to the M tag.
    ''' </summary>
    Sub Add_TK_Type7_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 7, SH, L1, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three straight segments summed, with L3 filling the third L slot of Add_TK_Ex.
    ''' </summary>
    Sub Add_TK_Type8_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 8, SH, L1, L2, L3, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Same sum as type 8; only the inserted block, TH.10, differs.
    ''' </summary>
    Sub Add_TK_Type9_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 9, SH, L1, L2, L3, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three segments plus one M.
    ''' </summary>
    Sub Add_TK_Type10_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 10, SH, L1, L2, L3, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three segments plus an M at each end.
    ''' </summary>
    Sub Add_TK_Type11_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 11, SH, L1, L2, L3, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L2 counted twice plus two M. Example: L1 = 400, L2 = 300, M = 100 gives 400 + 600 + 200 =
    ''' 1200.
    ''' </summary>
    Sub Add_TK_Type12_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + 2 * L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 12, SH, L1, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L1, L2 and M each counted twice; with L1 = 400, L2 = 300, M = 100 the length is 1600.
    ''' </summary>
    Sub Add_TK_Type13_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 13, SH, L1, L2, Xx, Xx, Xx, Xx, Xx, M, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' 2L1 + 2L2 + L3, with L3 written to the L3 slot.
    ''' </summary>
    Sub Add_TK_Type14_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Dim Xx As Integer
        Add_TK_Ex(X, Y, 14, SH, L1, L2, L3, Xx, Xx, Xx, Xx, Xx, Xx, Xx, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Length from diameter D as 3.14 × D plus two M; D and M are the only dimensions shown on the
    ''' block.
    ''' </summary>
    Sub Add_TK_Type15_Ex(ByVal X, ByVal Y, ByVal SH, ByVal D, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        ' The product is a Double; storing it in the Integer L2_S rounds to the nearest whole
        ' unit, with exact halves going to the even value. D = 300 and M = 100 give 942 + 200 =
        ' 1142.
        L2_S = 3.14 * D + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Dim Xx As Integer
        ' D goes to the D slot and M to the M slot; every L slot, R and H receive 0.
        Add_TK_Ex(X, Y, 15, SH, Xx, Xx, Xx, Xx, Xx, Xx, Xx, M, Xx, D, Xx, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' L1 + L2 + L3 like type 8, but the unused slots are filled from the zero locals A to H
    ''' instead of a shared Xx.
    ''' </summary>
    Sub Add_TK_Type16_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)


        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 16, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L1 + L2; nine zero locals fill L3 to L7, M, R, D and H.
    ''' </summary>
    Sub Add_TK_Type17_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H, i As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer

        L2_S = L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 17, SH, L1, L2, A, B, C, D, e, f, g, H, i, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' L1 + L2 + M. Counting the arguments after SH, M lands in the eighth slot, the M slot of
    ''' Add_TK_Ex.
    ''' </summary>
    Sub Add_TK_Type18_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 18, SH, L1, L2, A, B, C, D, e, M, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' L1 + L2 with two M; 1000, 2000 and M = 100 give 3200.
    ''' </summary>
    Sub Add_TK_Type19_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 19, SH, L1, L2, A, B, C, D, e, M, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, drawn with block TH.21.
    ''' </summary>
    Sub Add_TK_Type20_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 20, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Five segments with L3 counted twice. Example: 100, 200, 300, 400, 500 gives 100 + 200 + 600
    ''' + 400 + 500 = 1800.
    ''' </summary>
    Sub Add_TK_Type21_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + 2 * L3 + L4 + L5
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 21, SH, L1, L2, L3, L4, L5, A, B, C, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Three segments plus two M, with M in the M slot after four zero L slots.
    ''' </summary>
    Sub Add_TK_Type22_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 22, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Sum of four segments, L1 to L4, each shown in its own tag.
    ''' </summary>
    Sub Add_TK_Type23_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 23, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Same four-segment sum as type 23, inserted as block TH.25.
    ''' </summary>
    Sub Add_TK_Type24_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 24, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Four segments plus two M; zeros fill L5 to L7 and R, D, H.
    ''' </summary>
    Sub Add_TK_Type25_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 25, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Three segments plus two M, the same rule as types 11 and 22.
    ''' </summary>
    Sub Add_TK_Type26_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 26, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' 2L1 + 2L2 + L3, the same length as types 14, 37 and 42.
    ''' </summary>
    Sub Add_TK_Type27_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 27, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' 2L1 + 2M; only L1 and M reach the block, all other slots get 0.
    ''' </summary>
    Sub Add_TK_Type28_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H, I As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 28, SH, L1, A, B, C, D, e, f, M, g, H, I, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' 4L1 + 2M; L1 = 250 with M = 80 gives 1160. H does not enter the length and only fills the H
    ''' tag. The local is named h_ because Visual Basic names ignore case and H is already taken by
    ''' the parameter; h_ keeps the D slot at 0.
    ''' </summary>
    Sub Add_TK_Type29_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal H, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 4 * L1 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 29, SH, L1, A, B, C, D, e, f, M, g, h_, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Three segments plus two M, inserted as block TH.31.
    ''' </summary>
    Sub Add_TK_Type30_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 30, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Four segments plus two M, the same rule as type 25.
    ''' </summary>
    Sub Add_TK_Type31_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 31, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' 3.14 × R plus L1, L2 and M each doubled; the Double result is rounded into the Integer as in
    ''' type 15.
    ''' </summary>
    Sub Add_TK_Type32_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal R, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 3.14 * R + 2 * L1 + 2 * L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 32, SH, L1, L2, A, B, C, D, e, M, R, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' L1, L2 and L3 doubled plus a single L4; 100, 200, 300 and 400 give 1600.
    ''' </summary>
    Sub Add_TK_Type33_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + 2 * L3 + L4
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 33, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' 2L1 + 2L2 + L3 + 2M.
    ''' </summary>
    Sub Add_TK_Type34_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
  ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 34, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' L1 + 2L2 + 2M, the same rule as type 12.
    ''' </summary>
    Sub Add_TK_Type35_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + 2 * L2 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 35, SH, L1, L2, A, B, C, D, e, M, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Sum of four segments, as in types 23 and 24.
    ''' </summary>
    Sub Add_TK_Type36_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT

        Add_TK_Ex(X, Y, 36, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' 2L1 + 2L2 + L3; Draw_TK_Unit gives this type two row heights.
    ''' </summary>
    Sub Add_TK_Type37_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 37, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Three-segment sum, inserted as block TH.39.
    ''' </summary>
    Sub Add_TK_Type38_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 38, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.40.
    ''' </summary>
    Sub Add_TK_Type39_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 39, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' 2L1 + 2L2 + 3.14 × R, with R sent to the R slot. Example: L1 = 200, L2 = 300, R = 100 gives
    ''' 1000 + 314 = 1314.
    ''' </summary>
    Sub Add_TK_Type40_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal R, ByVal DK, _
 ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 3.14 * R + 2 * L1 + 2 * L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 40, SH, L1, L2, A, B, C, D, e, f, R, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' 2L1 + L2; only L1 and L2 reach the block.
    ''' </summary>
    Sub Add_TK_Type41_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_, i As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 41, SH, L1, L2, A, B, C, D, e, f, g, h_, i, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' 2L1 + 2L2 + L3, the same rule as types 14, 27 and 37.
    ''' </summary>
    Sub Add_TK_Type42_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = 2 * L1 + 2 * L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 42, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Four segments plus a single M.
    ''' </summary>
    Sub Add_TK_Type43_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 43, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Six segments with L3 and L4 each counted twice; only M, R, D and H receive zeros.
    ''' </summary>
    Sub Add_TK_Type44_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, A, B, C, D, e, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Seven segments with L4 and L5 doubled; every L slot is used and only M, R, D and H are 0.
    ''' </summary>
    Sub Add_TK_Type45_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, A, B, C, D, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.47.
    ''' </summary>
    Sub Add_TK_Type46_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 46, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.48.
    ''' </summary>
    Sub Add_TK_Type47_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 47, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three segments plus a single M.
    ''' </summary>
    Sub Add_TK_Type48_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 48, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Sum of four segments L1 to L4.
    ''' </summary>
    Sub Add_TK_Type49_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4

        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 49, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Four segments plus a single M, the same rule as type 43.
    ''' </summary>
    Sub Add_TK_Type50_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 50, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Four segments plus two M.
    ''' </summary>
    Sub Add_TK_Type51_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 51, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Three-segment sum, inserted as block TH.53.
    ''' </summary>
    Sub Add_TK_Type52_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 52, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three segments plus one M, the same rule as types 48, 55 and 56.
    ''' </summary>
    Sub Add_TK_Type53_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 53, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.55.
    ''' </summary>
    Sub Add_TK_Type54_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
    ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, H As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 54, SH, L1, L2, L3, A, B, C, D, e, f, g, H, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Three segments plus one M, inserted as block TH.56.
    ''' </summary>
    Sub Add_TK_Type55_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 55, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three segments plus one M, inserted as block TH.57.
    ''' </summary>
    Sub Add_TK_Type56_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 56, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Three segments plus an M at each end.
    ''' </summary>
    Sub Add_TK_Type57_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + 2 * M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 57, SH, L1, L2, L3, A, B, C, D, M, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Two-segment sum L1 + L2, as in types 5 and 17.
    ''' </summary>
    Sub Add_TK_Type58_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_, i As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 58, SH, L1, L2, A, B, C, D, e, f, g, h_, i, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Two-segment sum, inserted as block TH.60.
    ''' </summary>
    Sub Add_TK_Type59_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_, i As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 59, SH, L1, L2, A, B, C, D, e, f, g, h_, i, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Two-segment sum, inserted as block TH.61.
    ''' </summary>
    Sub Add_TK_Type60_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, _
    ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_, i As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 60, SH, L1, L2, A, B, C, D, e, f, g, h_, i, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.62.
    ''' </summary>
    Sub Add_TK_Type61_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 61, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.63.
    ''' </summary>
    Sub Add_TK_Type62_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
    ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 62, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Three-segment sum, inserted as block TH.64.
    ''' </summary>
    Sub Add_TK_Type63_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, _
    ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g, h_ As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 63, SH, L1, L2, L3, A, B, C, D, e, f, g, h_, DK, L2_S, SL1, SLA, DT, TL)
    End Sub
    ''' <summary>
    ''' Sum of four segments, inserted as block TH.65.
    ''' </summary>
    Sub Add_TK_Type64_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, _
    ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f, g As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 64, SH, L1, L2, L3, L4, A, B, C, D, e, f, g, DK, L2_S, SL1, SLA, DT, TL)
    End Sub

    ''' <summary>
    ''' Four segments plus one M, inserted as block TH.66.
    ''' </summary>
    Sub Add_TK_Type65_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, _
ByVal SL1, ByVal CK_Num)

        Dim A, B, C, D, e, f As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim L2_S As Integer
        L2_S = L1 + L2 + L3 + L4 + M
        L2_S = Hieu_Chinh_Chieu_Daic(L2_S, DK)
        Dim DT As Decimal = L2_S * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT


        Add_TK_Ex(X, Y, 65, SH, L1, L2, L3, L4, A, B, C, M, D, e, f, DK, L2_S, SL1, SLA, DT, TL)
    End Sub


    ''' <summary>
    ''' Inserts one schedule row as block TH.(tkID + 1) at (X, Y) and fills its attributes by tag.
    ''' All parameters are untyped, so each value is converted to text when assigned to TextString.
    ''' Example: tkID = 15 looks up block TH.16; a name missing from the block table makes the
    ''' lookup fail, and the transaction is then disposed without commit, so nothing is added.
    ''' </summary>
    Sub Add_TK_Ex(ByVal X, ByVal Y, ByVal tkID, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal M, ByVal R, ByVal D, ByVal H, ByVal DK, ByVal DAI, ByVal SL1, ByVal SLA, ByVal DT, ByVal TL)


        ' Works on the active document, like the other drawing routines here.
        Dim ThisDrawing As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = ThisDrawing.Database

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction

            ' Open the Block table for read

            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable

            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Open the Block table record Model space for write

            Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

            acBlkTblRec = acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Create Object ID inserted Block
            Dim myObjId_Block As ObjectId = acBlkTbl("TH." & (tkID + 1).ToString.Trim)


            ' INSERT BLOCK AUTOCAD 
            Dim acBlkRef As BlockReference = New BlockReference(New Point3d(X, Y, 0), myObjId_Block)
            '' Set Layer
            acBlkRef.Layer = LA_TEXT()

            ' The reference goes into model space first; its attribute references are added below,
            ' and the reference itself is registered with the transaction only at the end.
            acBlkTblRec.AppendEntity(acBlkRef)

            ' Loop through the block table record and print information
            Dim myBTR As BlockTableRecord = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForWrite)


            ' The loop walks the block definition, whose AttributeDefinition entities serve as
            ' templates; other entities such as lines or text are left as they are.
            For Each objId As ObjectId In myBTR
                Dim acEnt As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)
                ' If Attribute 
                If acEnt.GetType().Name = "AttributeDefinition" Then
                    ' The implicit conversion works because the type check above guarantees the
                    ' entity is an AttributeDefinition.
                    Dim attdef As AttributeDefinition = acEnt
                    ' Instance of attribute reference
                    Dim attref As New AttributeReference
                    ' Copies tag, text properties and default text from the definition and moves
                    ' them by the block transform to the inserted position.
                    attref.SetAttributeFromBlock(attdef, acBlkRef.BlockTransform)
                    ' Each tag is tested on its own; a tag that matches none of these keeps the
                    ' definition's default text.
                    If attref.Tag = "SH" Then attref.TextString = SH
                    If attref.Tag = "L1" Then attref.TextString = L1
                    If attref.Tag = "L2" Then attref.TextString = L2
                    If attref.Tag = "L3" Then attref.TextString = L3
                    If attref.Tag = "L4" Then attref.TextString = L4
                    If attref.Tag = "L5" Then attref.TextString = L5
                    If attref.Tag = "L6" Then attref.TextString = L6
                    If attref.Tag = "L7" Then attref.TextString = L7
                    If attref.Tag = "M" Then attref.TextString = M
                    If attref.Tag = "R" Then attref.TextString = R
                    If attref.Tag = "D" Then attref.TextString = D
                    If attref.Tag = "H" Then attref.TextString = H
                    If attref.Tag = "DK" Then attref.TextString = DK
                    If attref.Tag = "DAI" Then attref.TextString = DAI
                    If attref.Tag = "SL1" Then attref.TextString = SL1
                    If attref.Tag = "SLA" Then attref.TextString = SLA

                    ' DT and TL are rounded to one decimal only for display; 37.880064 shows as
                    ' 37.9.
                    If attref.Tag = "DT" Then attref.TextString = Math.Round(DT, 1)
                    If attref.Tag = "TL" Then attref.TextString = Math.Round(TL, 1)
                    ' Add attribute reference to the block 
                    acBlkRef.AttributeCollection.AppendAttribute(attref)
                    ' Each new attribute is registered with the transaction so it is committed
                    ' together with the block reference.
                    acTrans.AddNewlyCreatedDBObject(attref, True)
                End If
            Next

            ' The reference is registered after its attributes are appended, and the single commit
            ' then stores the whole row.
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            ' Save the changes and dispose of the transaction
            acTrans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Recomputes the developed length of row TK_ID from its record fields, without the lap
    ''' adjustment, which Draw_TK_Unit applies afterwards. Types with an empty case and any type not
    ''' listed leave TOTAL_L at its default of 0. For types 15 and 40 the arc term uses Math.PI,
    ''' whereas the matching row routines use 3.14.
    ''' </summary>
    Function Get_TK_TL(ByVal TK_ID As Integer)

        Dim TOTAL_L As Decimal
        ' Integer fields are widened to Decimal so the arc terms below keep their fraction.
        Dim D_Fi As Decimal = TK_Listc(TK_ID).D_Fi
        Dim L1 As Decimal = TK_Listc(TK_ID).F_L1
        Dim L2 As Decimal = TK_Listc(TK_ID).G_L2
        ' H L3 
        Dim L3 As Decimal = TK_Listc(TK_ID).H_L3
        Dim L4 As Decimal = TK_Listc(TK_ID).I_L4
        Dim L5 As Decimal = TK_Listc(TK_ID).J_L5
        Dim L6 As Decimal = TK_Listc(TK_ID).K_L6
        Dim L7 As Decimal = TK_Listc(TK_ID).L_L7

        Dim M As Decimal = TK_Listc(TK_ID).M_M
        Dim R As Decimal = TK_Listc(TK_ID).N_R


        Dim D As Decimal = TK_Listc(TK_ID).P_D
        Dim H As Decimal = TK_Listc(TK_ID).Q_H

        ' The formulas repeat those of the Add_TK_TypeN_Ex routines. Example: type 13 with L1 =
        ' 400, L2 = 300, M = 100 gives 1600, the same as Add_TK_Type13_Ex.
        Select Case TK_Listc(TK_ID).C_Type
            Case 1
                TOTAL_L = L2
            Case 2
                TOTAL_L = L2 + 2 * M
            Case 3
                TOTAL_L = L2 + 2 * M
            Case 5
                TOTAL_L = L1 + L2
            Case 8
                TOTAL_L = L1 + L2 + L3
            Case 12
                TOTAL_L = L1 + 2 * L2 + 2 * M
            Case 13
                TOTAL_L = 2 * L1 + 2 * L2 + 2 * M
            Case 15
                ' D = 300 and M = 100 give about 942.48 + 200 = 1142.48 here, against 1142 in the
                ' row block.
                TOTAL_L = Math.PI * D + 2 * M
            Case 16
                TOTAL_L = L1 + L2 + L3
            Case 17
                TOTAL_L = L1 + L2
            Case 20
                TOTAL_L = L1 + L2 + L3
            Case 21
                TOTAL_L = L1 + L2 + 2 * L3 + L4 + L5
            Case 23
                TOTAL_L = L1 + L2 + L3 + L4
            Case 24
                TOTAL_L = L1 + L2 + L3 + L4
            Case 27
                TOTAL_L = 2 * L1 + 2 * L2 + L3
            Case 29
                TOTAL_L = 4 * L1 + 2 * M
            Case 37
                TOTAL_L = 2 * L1 + 2 * L2 + L3
            Case 38
                TOTAL_L = L1 + L2 + L3
            Case 40
                ' L1 = 200, L2 = 300, R = 100 give about 1314.16 here, against 1314 in the row
                ' block.
                TOTAL_L = 2 * L1 + 2 * L2 + Math.PI * R
            ' These types have no formula here, so their length, and the mass derived from it, is
            ' 0.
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

        ' No return type is declared, so the Decimal is returned as Object and converted by the
        ' caller.
        Get_TK_TL = TOTAL_L

    End Function

    ''' <summary>
    ''' Returns the member count E_SL of the nearest header at or before TK_ID. If no header is
    ''' found, CK_Idx stays 0 and the count is read from slot 0, which Thong_Ke_Clear does not
    ''' reset.
    ''' </summary>
    Function GET_TK_SLCK(ByVal TK_ID As Integer)
        Dim CK_Idx As Integer
        Dim i1 As Integer
        ' Searching downward from TK_ID itself means a header index returns its own count.
        For i1 = TK_ID To 1 Step -1
            If TK_Listc(i1).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then
                CK_Idx = i1
                Exit For
            End If
        Next
        GET_TK_SLCK = TK_Listc(CK_Idx).E_SL

    End Function
    ''' <summary>
    ''' Counts the bar rows after header CK_ID, stopping at the next header or at TK_Numc. Records
    ''' with any other symbol are passed over without ending the count. Example: header at 5, rows
    ''' at 6 and 7, header at 8 gives 2.
    ''' </summary>
    Function GET_CK_SLTK(ByVal CK_ID) As Integer
        Dim i1 As Integer = 0
        ' The loop counter is typed Object, so the loop bounds and the array indexing go through
        ' late binding.
        Dim tk1 As Object
        For tk1 = CK_ID + 1 To TK_Numc
            If TK_Listc(tk1).A_Symbol = SYS_ID_TK_SYMBOL_02_TKc Then
                i1 = i1 + 1
            End If
            If TK_Listc(tk1).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then
                Exit For
            End If
        Next
        ' Draw_TK_Unit reads records CK_ID + 1 to CK_ID + this count, so it relies on a unit's
        ' rows following its header with no gaps.
        GET_CK_SLTK = i1

    End Function

    ''' <summary>
    ''' Entry point taking the table's top-left corner as two Decimals; it only builds the point and
    ''' delegates.
    ''' </summary>
    Sub Draw_Bang_Thong_Ke_Thep_Cot(ByVal Xo As Decimal, ByVal Yo As Decimal)

        ' Cau truc Table.
        Draw_Thong_Kec(New Point3d(Xo, Yo, 0))


    End Sub

    ''' <summary>
    ''' Draws the whole table: the title at insPoint, then one unit per header, each starting where
    ''' the previous one left CK_PONT. A header without rows leaves CK_PONT unchanged. The three
    ''' frame lines run from the title's lower edge down to the final CK_PONT.Y at offsets 0, 150
    ''' and 1890, the left edge, the name column boundary and the right edge also used by
    ''' Draw_TK_Unit.
    ''' </summary>
    Sub Draw_Thong_Kec(insPoint As Point3d)
        Dim CK_PONT As Point3d
        Insert_TK_Title(insPoint)
        ' Units start SYS_TK_TITLE_HEIGHTc below the insertion point; when no unit draws anything
        ' the frame lines have zero length.
        CK_PONT = New Point3d(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHTc, 0)

        Dim i1 As Integer
        ' Doc tung cau kien 
        For i1 = 1 To TK_Numc
            ' Only headers start a unit; bar rows are reached through their header.
            If TK_Listc(i1).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then
                ' CK_PONT is passed ByRef and comes back at the bottom-left corner of the unit
                ' just drawn.
                Draw_TK_Unit(i1, CK_PONT)
            End If
        Next
        ' DRAW FRAME 
        Add_Linec(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X, CK_PONT.Y, LA_BT)
        ' The name column boundary at X + 150 matches the X + 150 where Draw_TK_Unit starts each
        ' row block.
        Add_Linec(insPoint.X + 150, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X + 150, CK_PONT.Y, LA_BT)
        Add_Linec(insPoint.X + 1890, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X + 1890, CK_PONT.Y, LA_BT)

    End Sub

    ''' <summary>
    ''' Draws one member: its bar rows, the internal grid lines, the member name and the bottom
    ''' line, then moves Current_Point to the unit's bottom-left corner. Alongside the drawing it
    ''' totals mass per diameter in local arrays, using Get_TK_TL and the lap rule, and sorts those
    ''' totals by diameter.
    ''' </summary>
    Sub Draw_TK_Unit(ByVal CK_ID As Integer, ByRef Current_Point As Point3d)
        Dim Y, YY As Decimal
        Dim TK_NAME As String
        Dim TK_Type As Integer
        Dim D_Fi As Integer
        Dim CK_SL As Integer
        Dim CK_Num As Integer
        Dim CK_DT As Decimal
        Dim CK_TL As Decimal
        Dim CK_DK As Decimal
        Dim CK_SLCK As Integer
        Dim F_L1, G_L2, H_L3, I_L4, J_L5, K_L6, L_L7 As Integer
        Dim M_M, N_R, P_D, Q_H As Integer

        CK_SLCK = GET_CK_SLTK(CK_ID)
        ' A header with no bar rows draws nothing and leaves Current_Point where it was.
        If CK_SLCK = 0 Then Exit Sub
        Dim i1 As Integer
        ' The per-diameter totals use slots 1 to 10, so a unit can hold at most ten distinct
        ' diameters.
        Dim Mang_DKc(10) As Integer
        Dim Mang_DTc(10) As Decimal
        ' Number of distinct diameters found so far; slots 1 to this value are in use.
        Dim so_DK_tronga As Integer = 0 ' So loai dia khac nhau trong thong ke 

        ' Counts row heights rather than records, since tall types add 2.
        Dim Current_Row_Index = 0 ' Indec hang Thong ke cua tung dong 

        Dim X As Decimal = Current_Point.X

        ' YY stays at the unit's top edge, while Y ends at the bottom edge of the last row.
        YY = Current_Point.Y
        Y = YY
        ' The header's diameter field is divided by 1000 here; the mass totals below use each
        ' row's own diameter.
        CK_DK = TK_Listc(CK_ID).D_Fi / 1000
        For i1 = 1 To CK_SLCK
            ' Row i1 of the unit is the record i1 places after the header.
            With TK_Listc(CK_ID + i1)
                TK_NAME = .B_Name
                TK_Type = .C_Type
                D_Fi = .D_Fi
                CK_SL = .E_SL
                F_L1 = .F_L1
                G_L2 = .G_L2
                H_L3 = .H_L3
                I_L4 = .I_L4
                J_L5 = .J_L5
                K_L6 = .K_L6
                L_L7 = .L_L7
                M_M = .M_M
                N_R = .N_R
                P_D = .P_D
                Q_H = .Q_H
                ' The header's E_SL is the number of members; it is the same for every row of the
                ' unit.
                CK_Num = TK_Listc(CK_ID).E_SL

                ' Types 29, 37 and 40 take two row heights, all others one. Example with types 1,
                ' 29 and 5 in that order: the rows end at YY - 90, YY - 270 and YY - 360.
                Select Case TK_Type
                    '' FRAME KHUNG 
                    '' KHUNG NORLAZO BENG CHU 
                    Case 29, 37, 40
                        Current_Row_Index = Current_Row_Index + 2
                    Case Else
                        Current_Row_Index = Current_Row_Index + 1

                End Select
                ' Y is the bottom edge of the current row, and the row block is inserted there.
                Y = YY - Current_Row_Index * SYS_TK_ROW_HEIGHTc
                ' Separators go under every row but the last, whose bottom is drawn across the
                ' full width after the loop. The span from X + 250 to X + 855 is left without a
                ' line.
                If i1 < CK_SLCK Then
                    Add_Linec(X + 150, Y, X + 250, Y, LA_BT)
                    Add_Linec(X + 855, Y, X + 1890, Y, LA_BT)
                End If

                ' Only types whose case calls a routine get a block; the empty cases and unknown
                ' types leave the row blank but still take a row height.
                Select Case TK_Type
                    Case 1
                        ' Rows start at X + 150, right of the name column, and the mark name is
                        ' trimmed before it is written.
                        Call Add_TK_Type1_Ex(X + 150, Y, TK_NAME.Trim, G_L2, D_Fi, CK_SL, CK_Num)
                    Case 3
                        Call Add_TK_Type3_Ex(X + 150, Y, TK_NAME.Trim, G_L2, M_M, D_Fi, CK_SL, CK_Num)
                    Case 5
                        Call Add_TK_Type5_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, D_Fi, CK_SL, CK_Num)
                    Case 8
                        Call Add_TK_Type8_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 12
                        Call Add_TK_Type12_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, M_M, D_Fi, CK_SL, CK_Num)
                    Case 13
                        Call Add_TK_Type13_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, M_M, D_Fi, CK_SL, CK_Num)
                    Case 15
                        Call Add_TK_Type15_Ex(X + 150, Y, TK_NAME.Trim, P_D, M_M, D_Fi, CK_SL, CK_Num)
                    Case 16
                        Call Add_TK_Type16_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 17
                        Call Add_TK_Type17_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, D_Fi, CK_SL, CK_Num)
                    Case 20
                        Call Add_TK_Type20_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 21
                        Call Add_TK_Type21_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, I_L4, J_L5, D_Fi, CK_SL, CK_Num)
                    Case 23
                        Call Add_TK_Type23_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, CK_SL, CK_Num)
                    Case 24
                        Call Add_TK_Type24_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, CK_SL, CK_Num)
                    Case 27
                        Call Add_TK_Type27_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 29
                        ' Type 29 receives Q_H as its H argument, which is written to the block
                        ' but not used in its length.
                        Call Add_TK_Type29_Ex(X + 150, Y, TK_NAME.Trim, F_L1, M_M, Q_H, D_Fi, CK_SL, CK_Num)
                    Case 37
                        Call Add_TK_Type37_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 38
                        Call Add_TK_Type38_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, H_L3, D_Fi, CK_SL, CK_Num)
                    Case 40
                        Call Add_TK_Type40_Ex(X + 150, Y, TK_NAME.Trim, F_L1, G_L2, N_R, D_Fi, CK_SL, CK_Num)
                    Case 2
                        Call Add_TK_Type2_Ex(X + 150, Y, TK_NAME.Trim, G_L2, M_M, D_Fi, CK_SL, CK_Num)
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

                ' Recomputes the length from the record and applies the same lap rule as the row
                ' routine, so this mass matches the row's TL wherever the two formulas agree.
                CK_TL = Get_TK_TL(CK_ID + i1)
                CK_TL = Hieu_Chinh_Chieu_Daic(CK_TL, D_Fi)

                ' Mass = length × Fi_To_Mass(diameter) / 1000 × bars per member × members, the
                ' same product as TL in the row routines. Types with no length formula add 0.
                CK_DT = CK_TL * Fi_To_Mass(D_Fi) / 1000 * TK_Listc(CK_ID + i1).E_SL * TK_Listc(CK_ID).E_SL
                '' TINH TONG TRONG LUONG THEO DIA

                Dim type1_3 As Boolean = False
                Dim i2 As Integer
                ' Linear search through the diameters already seen in this unit.
                For i2 = 1 To so_DK_tronga

                    ' A match adds this row's mass to the existing total for that diameter.
                    If D_Fi = Mang_DKc(i2) Then
                        Mang_DTc(i2) = Mang_DTc(i2) + CK_DT
                        type1_3 = True
                        Exit For
                    End If
                Next

                ' A new diameter takes the next slot, so the arrays are filled in order of first
                ' appearance.
                If type1_3 = False Then 'nhieu cap dia
                    so_DK_tronga = so_DK_tronga + 1

                    Mang_DKc(so_DK_tronga) = D_Fi
                    Mang_DTc(so_DK_tronga) = CK_DT
                End If
            End With

        Next


        'NEW FORMAT NEW TABLE '

        Call Add_Linec(X + 250, YY, X + 250, Y, LA_BT)
        ' Column lines run the full height of the unit, from the top edge YY to the bottom edge Y,
        ' at the offsets that split the row blocks into columns.
        Call Add_Linec(X + 855, YY, X + 855, Y, LA_BT)
        Call Add_Linec(X + 980, YY, X + 980, Y, LA_BT)
        Call Add_Linec(X + 1200, YY, X + 1200, Y, LA_BT)
        Call Add_Linec(X + 1325, YY, X + 1325, Y, LA_BT)
        Call Add_Linec(X + 1450, YY, X + 1450, Y, LA_BT)
        Call Add_Linec(X + 1670, YY, X + 1670, Y, LA_BT)


        '        ' SXAPS XEP LAI MANG THONG KE THEO DAI LOAI DIA 
        For i1 = 1 To so_DK_tronga - 1
            ' Exchange sort putting the diameters in ascending order, each mass moving with its
            ' diameter. Example: diameters 20, 12, 16 become 12, 16, 20.
            For i2 As Integer = i1 + 1 To so_DK_tronga
                If Mang_DKc(i1) > Mang_DKc(i2) Then
                    ' xap xep
                    Dim a1 As Integer
                    Dim d1 As Decimal
                    a1 = Mang_DKc(i1)
                    d1 = Mang_DTc(i1)

                    Mang_DKc(i1) = Mang_DKc(i2)
                    Mang_DTc(i1) = Mang_DTc(i2)

                    Mang_DKc(i2) = a1
                    Mang_DTc(i2) = d1
                End If
            Next
        Next

        '        '' in ten hieu tung cau kien
        Call Add_CK_Namec(TK_Listc(CK_ID).B_Name.Trim, TK_Listc(CK_ID).E_SL, X, (Y + YY) / 2)
        ''  '      'DAU DONG TK 
        Add_Linec(X, Y, X + 1890, Y, LA_BT)

        ' Returned through the ByRef argument so the next unit starts on this unit's bottom line.
        Current_Point = New Point3d(X, Y, 0)

    End Sub

    ''' <summary>
    ''' Index of the header at or before TK_ID, searching downward, or 0 when none exists; it
    ''' returns the index where GET_TK_SLCK returns the count.
    ''' </summary>
    Function Return_TK_Last_CK_ID_from_TK_ID(ByVal TK_ID As Integer) As Integer
        Dim tk1 As Integer
        For tk1 = TK_ID To 1 Step -1
            If TK_Listc(tk1).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then
                Return_TK_Last_CK_ID_from_TK_ID = tk1
                Exit Function
            End If
        Next tk1
        ' Reached only when no header lies between 1 and TK_ID, including when TK_ID is below 1.
        Return_TK_Last_CK_ID_from_TK_ID = 0
    End Function

    ''' <summary>
    ''' Empties the list: TK_Numc goes to 0, and slots 1 to TK_Max_Sizec get a record with symbol 0,
    ''' an empty name and all numbers 0. Slot 0 is not touched.
    ''' </summary>
    Sub Thong_Ke_Clear()
        ' A local structure starts with every numeric field at 0, so only the name needs a value
        ' other than its default.
        Dim Thong_Ke_rec0 As Thong_Ke_Infoc
        TK_Numc = 0
        Thong_Ke_rec0.A_Symbol = 0
        ' B_Name becomes an empty string rather than staying Nothing, so a later Trim on a cleared
        ' record has a string to work on.
        Thong_Ke_rec0.B_Name = ""
        Dim tkidx As Integer
        ' Each slot receives its own copy of the structure, since structures are value types.
        For tkidx = 1 To TK_Max_Sizec
            TK_Listc(tkidx) = Thong_Ke_rec0
        Next
    End Sub


End Module
End Namespace
