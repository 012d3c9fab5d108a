' Builds a schedule table in the active AutoCAD drawing's model space from the shared record array
' TK_Listc. In that array, an entry whose A_Symbol is 1 heads a group, and the entries with
' A_Symbol 2 that follow it are the group's rows. Draw_Thong_Kec inserts the title block and
' passes each header to Draw_TK_Unit, which moves a shared Current_Point down by reference so the
' groups stack downward. For each row, Draw_TK_Unit calls the Add_TK_TypeN_Ex wrapper chosen by
' C_Type, which works out length, count and mass and passes them to Add_TK_Ex to fill a block's
' attributes. Draw_TK_Unit then recomputes the row's mass through Get_TK_TL to total it per
' diameter. Callers fill TK_Listc from index 1 and set TK_Numc before drawing, and Thong_Ke_Clear
' resets both.
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.AutoCAD.Colors
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.ComponentModel
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports ExcelDataReader
Imports System.Data.OleDb
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Text.Encoding
Imports System.Reflection.Assembly

''' <summary>
''' All state here is module-level and shared by every caller, so filling, drawing and clearing the
''' list must not interleave between two schedules.
''' </summary>
Module Thong_ke_thep_cot

#Region "THONG_KE_THEP_COT Values"
    'Variables
    Public TK_Numc As Integer  'Khai norlazo so luong phan tu of thong ke

    'Const

    Public Const SYS_TK_TITLE_HEIGHTc As Integer = 350
    ''' <summary>
    ''' Drawing units per table row: Draw_TK_Unit steps down one row per detail entry, two rows for
    ''' types 29, 37 and 40, plus one more row for the diameter summary.
    ''' </summary>
    Public Const SYS_TK_ROW_HEIGHTc As Integer = 90
    ''' <summary>
    ''' A_Symbol value that marks a group header entry; GET_CK_SLTK stops counting when it reaches
    ''' the next one.
    ''' </summary>
    Public Const SYS_ID_TK_SYMBOL_01_CKc As Integer = 1
    ''' <summary>
    ''' A_Symbol value that marks a detail entry; only these are counted as rows of the header above
    ''' them.
    ''' </summary>
    Public Const SYS_ID_TK_SYMBOL_02_TKc As Integer = 2
#End Region

#Region "THONG_KE_THEP_COT Structures"
    'Structure for every pc of thong ke
    Public Structure Thong_Ke_Infoc
        '0: (default)
        '1: Tim thay ID_CK
        '2: Tim thay ID_TK
        Dim A_Symbol As Integer
        ''' <summary>
        ''' Trimmed before use, either as the SH attribute of a detail row or as the group name text
        ''' drawn by Add_CK_Namec.
        ''' </summary>
        <VBFixedString(20)> Dim B_Name As String
        ''' <summary>
        ''' Chooses the wrapper in Draw_TK_Unit, the length formula in Get_TK_TL and, through
        ''' Add_TK_Ex, the block named "TH." followed by C_Type plus one.
        ''' </summary>
        Dim C_Type As Integer
        ''' <summary>
        ''' On a detail entry this is passed as DK to the wrapper and to Fi_To_Mass, and it is the
        ''' key for the per-diameter totals.
        ''' </summary>
        Dim D_Fi As Integer
        ''' <summary>
        ''' On a detail entry this is the count per group (SL1); on a header entry it is the group
        ''' multiplier that Draw_TK_Unit passes as CK_Num.
        ''' </summary>
        Dim E_SL As Integer
        ''' <summary>
        ''' F_L1 through L_L7 feed the L1 to L7 attribute tags; Draw_TK_Unit forwards only L1 to L5
        ''' to the wrappers.
        ''' </summary>
        Dim F_L1 As Integer
        Dim G_L2 As Integer
        Dim H_L3 As Integer
        Dim I_L4 As Integer
        Dim J_L5 As Integer
        Dim K_L6 As Integer
        Dim L_L7 As Integer
        ''' <summary>
        ''' M_M, N_R, P_D and Q_H feed the M, R, D and H tags; the dispatch reads P_D only for type
        ''' 15 and Q_H only for type 29.
        ''' </summary>
        Dim M_M As Integer
        Dim N_R As Integer
        Dim P_D As Integer
        Dim Q_H As Integer
    End Structure
#End Region

#Region "THONG_KE_THEP_COT Functions"

    ''' <summary>
    ''' Declares 1001 slots, indices 0 to 1000, but every loop starts at index 1, and TK_Numc holds
    ''' the last used index.
    ''' </summary>
    Public TK_Listc(1000) As Thong_Ke_Infoc
    ''' <summary>
    ''' Upper bound that Thong_Ke_Clear resets to; it has to stay within the declared bound of
    ''' TK_Listc or the reset loop would run out of range.
    ''' </summary>
    Public TK_Max_Sizec As Integer = 1000

    ''' <summary>
    ''' Draws the group label column: the name and a count, both rotated 90 degrees, at X offsets 70
    ''' and 120 from Xo on the same Y. Draw_TK_Unit passes the midpoint of the group's height as Y
    ''' so the text is centred vertically. The call to A1B2C3 comes before anything else.
    ''' </summary>
    Public Sub Add_CK_Namec(ByVal CK_Name, ByVal CK_Num, ByVal Xo, ByVal Y)
        A1B2C3()
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            Dim btr As BlockTableRecord
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim tbl As TextStyleTable
            tbl = tr.GetObject(db.TextStyleTableId, OpenMode.ForWrite)
            Dim acText As New DBText
            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(0, 0, 0)
            acText.Rotation = Math.PI / 2
            acText.Height = 25
            acText.TextString = CK_Name
            ' With a centred horizontal mode the alignment point, not Position, decides where the
            ' text sits, so Position is left at the origin.
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(Xo + 70, Y, 0)
            acText.Layer = LA_TEXT()
            ' The STEXT lookup in the text style table needs that style to exist in the drawing;
            ' both texts use it.
            Ve_Cot.mdl2.SET_TEXT_STYLE(acText, tbl("STEXT"))
            acText.WidthFactor = 0.7
            btr.AppendEntity(acText)
            tr.AddNewlyCreatedDBObject(acText, True)

            Dim acText1 As New DBText
            acText1.SetDatabaseDefaults()
            acText1.Position = New Point3d(0, 0, 0)
            acText1.Rotation = Math.PI / 2
            acText1.Height = 25
            ' Str puts a leading space before non-negative numbers, which Trim removes, so a count
            ' of 4 gives "(SL: 4)".
            acText1.TextString = "(SL: " & Str(CK_Num).Trim & ")"
            acText1.HorizontalMode = TextHorizontalMode.TextCenter
            acText1.AlignmentPoint = New Point3d(Xo + 120, Y, 0)
            acText1.Layer = LA_TEXT()
            Ve_Cot.mdl2.SET_TEXT_STYLE(acText1, tbl("STEXT"))
            acText1.WidthFactor = 0.7
            acText1.ColorIndex = 7
            btr.AppendEntity(acText1)
            tr.AddNewlyCreatedDBObject(acText1, True)

            ' A single commit adds both texts together; if an exception escapes first, the Using
            ' block disposes the transaction and neither text is kept.
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns a length unchanged up to 11700. Above that it adds one overlap of
    ''' SYS_TK_Chieu_dai_noi_chongc times tD for each extra piece, where each piece carries 11700
    ''' minus that overlap. Example with an overlap of 400 and tL 20000: Int(19599/11300) is 1, so
    ''' the result is 20400.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Daic(ByVal tL As Decimal, ByVal tD As Decimal)

        ' Lengths of exactly 11700 take this branch and get no addition.
        If tL <= 11700 Then
            Return tL
        Else
            Dim tD1 As Decimal = SYS_TK_Chieu_dai_noi_chongc * tD
            ' Int floors the ratio, and the minus one stops an exact multiple from counting an
            ' extra overlap: with overlap 400 and tL 23000 the ratio is 22599/11300, giving 1, so
            ' 23400 is returned rather than 23800.
            Dim SL_noi As Decimal = Int((tL - tD1 - 1) / (11700 - tD1))
            Dim tD2 As Decimal = tD1 * SL_noi
            Return tL + tD2
        End If

    End Function

    ''' <summary>
    ''' Maps DK to a value by range: up to 6 gives 50, 7 or 8 gives 60, 9 or 10 gives 80, 11 and
    ''' above give 100. The four tests cover every integer, so tM is always set; DK 9 returns 80.
    ''' </summary>
    Public Function Get_Mc(ByVal DK As Integer) As Integer

        Dim tM As Integer
        If DK <= 6 Then
            tM = 50
        End If
        If DK = 7 Or DK = 8 Then
            tM = 60
        End If
        If DK = 9 Or DK = 10 Then
            tM = 80
        End If
        If DK >= 11 Then
            tM = 100
        End If

        Return tM
    End Function

    ''' <summary>
    ''' Mass per unit length as the square of Fi times 0.006165376; Fi 16 gives 1.578336256.
    ''' Draw_TK_Unit multiplies it by a length and divides by 1000.
    ''' </summary>
    Public Function Fi_To_Mass(ByVal Fi) As Decimal
        Dim Mass As Decimal
        Mass = Fi ^ 2 * 0.006165376
        Fi_To_Mass = Mass
    End Function

    ''' <summary>
    ''' Inserts the title block at insPoint on the text layer, with no attributes filled;
    ''' Draw_Thong_Kec then starts the rows 350 units below this point.
    ''' </summary>
    Public Sub Insert_TK_Title(ByVal insPoint As Point3d)
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            Dim btr As BlockTableRecord
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim btrId As ObjectId
            ' Needs a block definition named TIEUDE.BTKD already in the drawing's block table.
            btrId = bt("TIEUDE.BTKD")
            Dim btref As New BlockReference(insPoint, btrId)
            btref.Layer = LA_TEXT()
            btr.AppendEntity(btref)
            tr.AddNewlyCreatedDBObject(btref, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Type 1 wrapper: the length is just L2. Example: L2 3000, DK 16, SL1 4, CK_Num 2 gives SLA 8,
    ''' DAI 3000, DT 24 and TL about 37.88, which the block shows as 37.9.
    ''' </summary>
    Public Sub Add_TK_Type1_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)


        ' Total count over the whole group: the per-group count times the header's multiplier.
        Dim SLA As Integer = SL1 * CK_Num
        ' These locals are never assigned, so they pass zero into the attribute slots this type
        ' does not use.
        Dim F, G, H, I, J, K, R, D, N, P As Integer, DT, TL As Decimal
        Dim DAI As Integer = L2
        ' The lap correction is applied before DT and TL, so both use the adjusted length; DAI
        ' being Integer rounds the Decimal result.
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        ' Dividing by 1000 turns the summed length into the larger unit the DT attribute shows.
        DT = DAI * SLA / 1000
        ' Same mass formula as Fi_To_Mass, inlined, applied to DT.
        TL = DK ^ 2 * 0.006165376 * DT
        ' Arguments line up by position with Add_TK_Ex (L1 to L7, then M, R, D, H): here only the
        ' L2 slot gets a value and the rest are zeros.
        Add_TK_Ex(X, Y, 1, SH, F, L2, G, H, I, J, K, R, D, N, P, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 2 length is L2 plus M at both ends; L2 and M go to their own slots. Example: L2 2000, M
    ''' 100 gives DAI 2200.
    ''' </summary>
    Public Sub Add_TK_Type2_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim DAI As Integer = L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 2, SH, F, L2, G, H, I, J, K, M, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slot layout as type 2, but it selects block TH.4; Draw_TK_Unit uses this
    ''' wrapper for C_Type 3.
    ''' </summary>
    Public Sub Add_TK_Type3_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim DAI As Integer = L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 3, SH, F, L2, G, H, I, J, K, M, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slot layout as type 2, drawn with block TH.5.
    ''' </summary>
    Public Sub Add_TK_Type4_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim DAI As Integer = L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 4, SH, F, L2, G, H, I, J, K, M, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 5 sums L1 and L2 and fills only those two slots. Example: 1200 plus 800 gives 2000
    ''' before correction.
    ''' </summary>
    Public Sub Add_TK_Type5_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim DAI As Integer = L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 5, SH, L1, L2, F, G, H, I, J, K, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 6 adds a single M to L1 and L2; the M slot gets M and the H slot a zero local.
    ''' </summary>
    Public Sub Add_TK_Type6_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, R, D, K As Integer
        Dim DAI As Integer = L1 + L2 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 6, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Like type 6 but with M counted twice, so L1 1000, L2 500, M 100 gives 1700.
    ''' </summary>
    Public Sub Add_TK_Type7_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, R, D, K As Integer
        Dim DAI As Integer = L1 + L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 7, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 8 sums three segments and fills L1 to L3; this layout is shared by types 9, 16, 20, 38,
    ''' 39 and others below.
    ''' </summary>
    Public Sub Add_TK_Type8_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D As Integer
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 8, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 8, drawn with block TH.10.
    ''' </summary>
    Public Sub Add_TK_Type9_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D As Integer
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 9, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 10 adds one M to three segments; L4 to L7 get zeros and M lands in the M slot.
    ''' </summary>
    Public Sub Add_TK_Type10_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R As Integer
        Dim DAI As Integer = L1 + L2 + L3 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 10, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' As type 10 but with M counted twice: 500, 600, 700 and M 100 give 2000.
    ''' </summary>
    Public Sub Add_TK_Type11_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R As Integer
        Dim DAI As Integer = L1 + L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 11, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 12 counts L2 and M twice: L1 500, L2 200, M 100 give 1100, matching Get_TK_TL case 12.
    ''' </summary>
    Public Sub Add_TK_Type12_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, R, D, K As Integer
        Dim DAI As Integer = L1 + 2 * L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 12, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 13 counts all three values twice: L1 300, L2 200, M 100 give 1200.
    ''' </summary>
    Public Sub Add_TK_Type13_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, R, D, K As Integer
        Dim DAI As Integer = 2 * L1 + 2 * L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 13, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 14 counts L1 and L2 twice and L3 once; the three values fill L1 to L3.
    ''' </summary>
    Public Sub Add_TK_Type14_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, D As Integer
        Dim DAI As Integer = 2 * L1 + 2 * L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 14, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 15 uses a circle perimeter of 3.14 times D plus M at both ends; the Double result is
    ''' rounded into the Integer DAI. D 300, M 100 gives 942 plus 200, which is 1142. D goes to the
    ''' D slot and M to the M slot, and all L slots are zero.
    ''' </summary>
    Public Sub Add_TK_Type15_Ex(ByVal X, ByVal Y, ByVal SH, ByVal D, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim SLA As Integer = SL1 * CK_Num
        Dim F, G, H, I, J, K, R, N, P As Integer
        Dim DAI As Integer = 3.14 * D + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 15, SH, F, G, H, I, J, K, N, M, R, D, P, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment sum and slot layout as type 8, drawn with block TH.17.
    ''' </summary>
    Public Sub Add_TK_Type16_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 16, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same two-segment sum and slot layout as type 5, drawn with block TH.18.
    ''' </summary>
    Public Sub Add_TK_Type17_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 17, SH, L1, L2, F, G, H, I, J, K, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slot layout as type 6, drawn with block TH.19.
    ''' </summary>
    Public Sub Add_TK_Type18_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 18, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slot layout as type 7, drawn with block TH.20.
    ''' </summary>
    Public Sub Add_TK_Type19_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 19, SH, L1, L2, F, G, H, I, J, M, R, D, K, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment sum and slot layout as type 8, drawn with block TH.21.
    ''' </summary>
    Public Sub Add_TK_Type20_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 20, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 21 fills L1 to L5 and counts L3 twice: 100, 200, 300, 200, 100 give 1200.
    ''' </summary>
    Public Sub Add_TK_Type21_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + 2 * L3 + L4 + L5
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 21, SH, L1, L2, L3, L4, L5, F, G, H, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slot layout as type 11, drawn with block TH.23.
    ''' </summary>
    Public Sub Add_TK_Type22_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 22, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Four-segment sum filling L1 to L4; types 24, 36, 49 and 64 share this layout.
    ''' </summary>
    Public Sub Add_TK_Type23_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 23, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same as type 23, drawn with block TH.25.
    ''' </summary>
    Public Sub Add_TK_Type24_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 24, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Four segments plus M counted twice; M goes to the M slot after four zeros for L5 to L7.
    ''' </summary>
    Public Sub Add_TK_Type25_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 25, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length as type 11; the M slot gets M and R, D, H get zeros.
    ''' </summary>
    Public Sub Add_TK_Type26_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 26, SH, L1, L2, L3, F, G, H, I, M, J, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 14, drawn with block TH.28.
    ''' </summary>
    Public Sub Add_TK_Type27_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 27, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 28 counts L1 and M twice each; only the L1 and M slots get values.
    ''' </summary>
    Public Sub Add_TK_Type28_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, N As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 28, SH, L1, F, G, H, I, J, K, M, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 29 counts L1 four times and M twice, and H goes only to the H tag, not into the length.
    ''' L1 250 and M 100 give 1200. Draw_TK_Unit gives this type two rows.
    ''' </summary>
    Public Sub Add_TK_Type29_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal M, ByVal H, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, I, J, K, R, D, N As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 4 * L1 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 29, SH, L1, F, G, I, J, K, N, M, R, D, H, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 11, drawn with block TH.31.
    ''' </summary>
    Public Sub Add_TK_Type30_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 30, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 25, drawn with block TH.32.
    ''' </summary>
    Public Sub Add_TK_Type31_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 31, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 32 adds a half-circle of 3.14 times R to doubled L1, L2 and M; R 100, L1 200, L2 300, M
    ''' 50 give 314 plus 1100, which is 1414.
    ''' </summary>
    Public Sub Add_TK_Type32_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 3.14 * R + 2 * L1 + 2 * L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 32, SH, L1, L2, F, G, H, I, J, M, R, K, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 33 counts L1 to L3 twice and L4 once, filling L1 to L4.
    ''' </summary>
    Public Sub Add_TK_Type33_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * L2 + 2 * L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 33, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 34 counts L1, L2 and M twice and L3 once; M goes to the M slot.
    ''' </summary>
    Public Sub Add_TK_Type34_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 34, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length as type 12, but the R, D and H slots take zero locals in a different order.
    ''' </summary>
    Public Sub Add_TK_Type35_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + 2 * L2 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 35, SH, L1, L2, F, G, H, I, J, M, D, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same four-segment layout as type 23, drawn with block TH.37.
    ''' </summary>
    Public Sub Add_TK_Type36_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 36, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length as type 14; Draw_TK_Unit gives type 37 two rows.
    ''' </summary>
    Public Sub Add_TK_Type37_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 37, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.39.
    ''' </summary>
    Public Sub Add_TK_Type38_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 38, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.40.
    ''' </summary>
    Public Sub Add_TK_Type39_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 39, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 40 uses a half-circle of 3.14 times R plus doubled L1 and L2, with R in the R slot and
    ''' M zero. Draw_TK_Unit gives this type two rows.
    ''' </summary>
    Public Sub Add_TK_Type40_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal R, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, D, N As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 3.14 * R + 2 * L1 + 2 * L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 40, SH, L1, L2, F, G, H, I, J, K, R, D, N, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 41 counts L1 twice and L2 once: L1 150 and L2 900 give 1200.
    ''' </summary>
    Public Sub Add_TK_Type41_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, T As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 41, SH, L1, L2, F, G, H, I, J, K, R, D, T, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 14, drawn with block TH.43.
    ''' </summary>
    Public Sub Add_TK_Type42_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = 2 * L1 + 2 * L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 42, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Four segments plus a single M, with M in the M slot.
    ''' </summary>
    Public Sub Add_TK_Type43_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 43, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 44 fills L1 to L6, counting L3 and L4 twice; L7 and the M, R, D, H slots get zeros.
    ''' </summary>
    Public Sub Add_TK_Type44_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + 2 * L3 + 2 * L4 + L5 + L6
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 44, SH, L1, L2, L3, L4, L5, L6, F, G, H, I, J, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Type 45 fills all seven L slots and counts L4 and L5 twice; only M, R, D and H get zeros.
    ''' </summary>
    Public Sub Add_TK_Type45_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + 2 * L4 + 2 * L5 + L6 + L7
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 45, SH, L1, L2, L3, L4, L5, L6, L7, F, G, H, I, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.47.
    ''' </summary>
    Public Sub Add_TK_Type46_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 46, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.48.
    ''' </summary>
    Public Sub Add_TK_Type47_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 47, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 10, drawn with block TH.49.
    ''' </summary>
    Public Sub Add_TK_Type48_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 48, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same four-segment layout as type 23, drawn with block TH.50.
    ''' </summary>
    Public Sub Add_TK_Type49_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 49, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 43, drawn with block TH.51.
    ''' </summary>
    Public Sub Add_TK_Type50_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 50, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 25, drawn with block TH.52.
    ''' </summary>
    Public Sub Add_TK_Type51_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 51, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.53.
    ''' </summary>
    Public Sub Add_TK_Type52_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 52, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 10, drawn with block TH.54.
    ''' </summary>
    Public Sub Add_TK_Type53_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 53, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.55.
    ''' </summary>
    Public Sub Add_TK_Type54_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 54, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 10, drawn with block TH.56.
    ''' </summary>
    Public Sub Add_TK_Type55_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 55, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 10, drawn with block TH.57.
    ''' </summary>
    Public Sub Add_TK_Type56_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 56, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 11, drawn with block TH.58.
    ''' </summary>
    Public Sub Add_TK_Type57_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + 2 * M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 57, SH, L1, L2, L3, F, G, H, I, M, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same two-segment layout as type 5, drawn with block TH.59.
    ''' </summary>
    Public Sub Add_TK_Type58_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, T As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 58, SH, L1, L2, F, G, H, I, J, K, R, D, T, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same two-segment layout as type 5, drawn with block TH.60.
    ''' </summary>
    Public Sub Add_TK_Type59_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, T As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 59, SH, L1, L2, F, G, H, I, J, K, R, D, T, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same two-segment layout as type 5, drawn with block TH.61.
    ''' </summary>
    Public Sub Add_TK_Type60_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D, T As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 60, SH, L1, L2, F, G, H, I, J, K, R, D, T, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.62.
    ''' </summary>
    Public Sub Add_TK_Type61_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 61, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.63.
    ''' </summary>
    Public Sub Add_TK_Type62_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 62, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same three-segment layout as type 8, drawn with block TH.64.
    ''' </summary>
    Public Sub Add_TK_Type63_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R, D As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 63, SH, L1, L2, L3, F, G, H, I, J, K, R, D, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same four-segment layout as type 23, drawn with block TH.65.
    ''' </summary>
    Public Sub Add_TK_Type64_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, K, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 64, SH, L1, L2, L3, L4, F, G, H, I, J, K, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Same length and slots as type 43, drawn with block TH.66.
    ''' </summary>
    Public Sub Add_TK_Type65_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)

        Dim F, G, H, I, J, R As Integer
        Dim SLA As Integer = SL1 * CK_Num
        Dim DAI As Integer = L1 + L2 + L3 + L4 + M
        DAI = Hieu_Chinh_Chieu_Daic(DAI, DK)
        Dim DT As Decimal = DAI * SLA / 1000
        Dim TL As Decimal = DK ^ 2 * 0.006165376 * DT
        Add_TK_Ex(X, Y, 65, SH, L1, L2, L3, L4, F, G, H, M, I, J, R, DK, DAI, SL1, SLA, DT, TL)

    End Sub

    ''' <summary>
    ''' Inserts one detail row as a block reference at X, Y and copies every attribute definition of
    ''' the block into it, filling each tag that matches a parameter. Tags with no matching
    ''' parameter keep the definition's default text. All parameters are untyped, so numbers become
    ''' the attribute's string through implicit conversion.
    ''' </summary>
    Public Sub Add_TK_Ex(ByVal X, ByVal Y, ByVal tkID, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal L4, ByVal L5, ByVal L6, ByVal L7, ByVal M, ByVal R, ByVal D, ByVal H, ByVal DK, ByVal DAI, ByVal SL1, ByVal SLA, ByVal DT, ByVal TL)
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            Dim btr As BlockTableRecord
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim btrId As ObjectId
            ' Block names run one above the type number: type 1 uses TH.2 and type 65 uses TH.66,
            ' and the block must already be defined in the drawing.
            btrId = bt("TH." & (tkID + 1).ToString.Trim)
            Dim btref As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(X, Y, 0),
        btrId)
            btref.Layer = LA_TEXT()
            ' The reference is appended to model space before the loop so that attributes can be
            ' attached to a reference that is already in the database.
            btr.AppendEntity(btref)
            Dim btrRecord As BlockTableRecord
            btrRecord = tr.GetObject(btref.BlockTableRecord, OpenMode.ForWrite)
            Dim id As ObjectId
            Dim ent As Entity
            ' Walks the block definition itself, so each attribute definition yields exactly one
            ' attribute reference on this insert.
            For Each id In btrRecord
                ent = tr.GetObject(id, OpenMode.ForWrite)
                'Check ent type
                If ent.GetType().Name = "AttributeDefinition" Then
                    Dim attDef As AttributeDefinition = ent
                    Dim attRef As New AttributeReference
                    ' Copying through the reference's transform places each attribute at the
                    ' insert point rather than at the definition's origin.
                    attRef.SetAttributeFromBlock(attDef, btref.BlockTransform)
                    If attRef.Tag = "SH" Then
                        attRef.TextString = SH
                    End If
                    If attRef.Tag = "L1" Then
                        attRef.TextString = L1
                    End If
                    If attRef.Tag = "L2" Then
                        attRef.TextString = L2
                    End If
                    If attRef.Tag = "L3" Then
                        attRef.TextString = L3
                    End If

                    If attRef.Tag = "L4" Then
                        attRef.TextString = L4
                    End If
                    If attRef.Tag = "L5" Then
                        attRef.TextString = L5
                    End If
                    If attRef.Tag = "L6" Then
                        attRef.TextString = L6
                    End If

                    If attRef.Tag = "L7" Then
                        attRef.TextString = L7
                    End If

                    If attRef.Tag = "M" Then
                        attRef.TextString = M
                    End If
                    If attRef.Tag = "R" Then
                        attRef.TextString = R
                    End If
                    If attRef.Tag = "D" Then
                        attRef.TextString = D
                    End If

                    If attRef.Tag = "H" Then
                        attRef.TextString = H
                    End If


                    If attRef.Tag = "DK" Then
                        attRef.TextString = DK
                    End If
                    If attRef.Tag = "DAI" Then
                        attRef.TextString = DAI
                    End If
                    If attRef.Tag = "SL1" Then
                        attRef.TextString = SL1
                    End If
                    If attRef.Tag = "SLA" Then
                        attRef.TextString = SLA
                    End If
                    If attRef.Tag = "DT" Then
                        ' DT and TL are rounded to one decimal only for display; the callers'
                        ' values are not changed.
                        attRef.TextString = Math.Round(DT, 1)
                    End If
                    If attRef.Tag = "TL" Then
                        attRef.TextString = Math.Round(TL, 1)
                    End If
                    ' Each attribute is added to the reference before the transaction learns of
                    ' it, for every definition whether or not its tag matched.
                    btref.AttributeCollection.AppendAttribute(attRef)
                    tr.AddNewlyCreatedDBObject(attRef, True)
                End If
            Next
            ' The reference is registered only after all its attributes, and the commit then
            ' writes the whole row at once.
            tr.AddNewlyCreatedDBObject(btref, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds a detail entry's uncorrected length from its stored fields according to C_Type, for
    ''' Draw_TK_Unit's diameter totals. Types listed with empty cases, and any type not listed,
    ''' leave A at zero, so they add no mass to the totals.
    ''' </summary>
    Public Function Get_TK_TL(ByVal TK_ID As Integer)
        Dim A As Decimal
        Dim tD As Decimal = TK_Listc(TK_ID).D_Fi
        Dim tF_L1 As Decimal = TK_Listc(TK_ID).F_L1
        Dim tG_L2 As Decimal = TK_Listc(TK_ID).G_L2
        Dim tH_L3 As Decimal = TK_Listc(TK_ID).H_L3
        Dim tI_L4 As Decimal = TK_Listc(TK_ID).I_L4
        Dim tJ_L5 As Decimal = TK_Listc(TK_ID).J_L5
        Dim tK_L6 As Decimal = TK_Listc(TK_ID).K_L6
        Dim tL_L7 As Decimal = TK_Listc(TK_ID).L_L7
        Dim tM_M As Decimal = TK_Listc(TK_ID).M_M
        Dim tN_R As Decimal = TK_Listc(TK_ID).N_R
        Dim tP_D As Decimal = TK_Listc(TK_ID).P_D
        Dim tQ_H As Decimal = TK_Listc(TK_ID).Q_H

        ' Each formula matches the DAI sum in the wrapper of the same number; for example, case 13
        ' with L1 300, L2 200, M 100 gives 1200.
        Select Case TK_Listc(TK_ID).C_Type
            Case 1
                A = tG_L2

            Case 2
                A = tG_L2 + 2 * tM_M

            Case 3
                A = tG_L2 + 2 * tM_M

            Case 5
                A = tF_L1 + tG_L2

            Case 8
                A = tF_L1 + tG_L2 + tH_L3

            Case 12
                A = tF_L1 + 2 * tG_L2 + 2 * tM_M

            Case 13
                A = 2 * tF_L1 + 2 * tG_L2 + 2 * tM_M

            Case 15
                ' Uses Math.PI for the perimeter term, where the type 15 wrapper uses 3.14.
                A = Math.PI * tP_D + 2 * tM_M

            Case 16
                A = tF_L1 + tG_L2 + tH_L3

            Case 17
                A = tF_L1 + tG_L2

            Case 20
                A = tF_L1 + tG_L2 + tH_L3

            Case 21
                A = tF_L1 + tG_L2 + 2 * tH_L3 + tI_L4 + tJ_L5

            Case 23
                A = tF_L1 + tG_L2 + tH_L3 + tI_L4

            Case 24
                A = tF_L1 + tG_L2 + tH_L3 + tI_L4

            Case 27
                A = 2 * tF_L1 + 2 * tG_L2 + tH_L3

            Case 29
                A = 4 * tF_L1 + 2 * tM_M

            Case 37
                A = 2 * tF_L1 + 2 * tG_L2 + tH_L3

            Case 38
                A = tF_L1 + tG_L2 + tH_L3

            Case 40
                ' P_D is not used here; the curved term comes from N_R.
                A = 2 * tF_L1 + 2 * tG_L2 + Math.PI * tN_R

            ' These cases match but assign nothing, so A keeps its initial zero.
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
        Return A
    End Function

    ''' <summary>
    ''' Finds the nearest header at or above TK_ID by walking backward and returns that header's
    ''' multiplier. If no header is found, CK_ID stays 0 and slot 0's E_SL is returned.
    ''' </summary>
    Public Function GET_TK_SLCK(ByVal TK_ID As Integer)
        Dim CK_ID As Integer
        For i As Integer = TK_ID To 1 Step -1
            If TK_Listc(i).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then
                CK_ID = i
                Exit For
            End If
        Next
        Return TK_Listc(CK_ID).E_SL
    End Function

    ''' <summary>
    ''' Counts detail entries after a header, stopping at the next header or at TK_Numc. With
    ''' symbols 1, 2, 2, 1, 2 in slots 1 to 5, a header at 1 gives 2. Draw_TK_Unit reads that many
    ''' slots directly after the header, so the details have to be contiguous.
    ''' </summary>
    Public Function GET_CK_SLTK(ByVal CK_ID As Object) As Integer
        Dim Num As Integer = 0
        For i As Object = CK_ID + 1 To TK_Numc
            If TK_Listc(i).A_Symbol = SYS_ID_TK_SYMBOL_02_TKc Then Num += 1
            'Khi gap ID_CK tiep theo, se dung
            If TK_Listc(i).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then Exit For
        Next
        Return Num
    End Function

    ''' <summary>
    ''' Draws the whole schedule: the title, then each header's group in list order, each starting
    ''' where the previous one ended. The three vertical border lines are drawn last because their
    ''' bottom is only known after all groups have moved Current_Point down.
    ''' </summary>
    Public Sub Draw_Thong_Kec(ByVal insPoint As Point3d)
        Insert_TK_Title(insPoint)
        'Draw table title
        Dim Current_Point As Point3d = New Point3d(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHTc, 0)
        For ID As Integer = 1 To TK_Numc
            ' Detail entries are skipped here; Draw_TK_Unit reaches them through their header.
            If TK_Listc(ID).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then Draw_TK_Unit(ID, Current_Point)
        Next
        ' With no drawable groups, Current_Point stays at the title bottom and these lines have
        ' zero length.
        Add_Linec(insPoint.X, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X, Current_Point.Y, LA_BT())
        Add_Linec(insPoint.X + 150, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X + 150, Current_Point.Y, LA_BT())
        Add_Linec(insPoint.X + 1890, insPoint.Y - SYS_TK_TITLE_HEIGHTc, insPoint.X + 1890, Current_Point.Y, LA_BT())
    End Sub

    ''' <summary>
    ''' Draws one group: a row for each detail entry, inner column lines, a summary row of mass per
    ''' diameter, and the group name at the left. On return, Current_Point is moved to the group's
    ''' bottom edge so the caller can stack the next group below it.
    ''' </summary>
    Public Sub Draw_TK_Unit(ByVal CK_ID As Integer, ByRef Current_Point As Point3d)
        Dim CK_SL_TK As Integer = GET_CK_SLTK(CK_ID)
        ' A header with no detail entries draws nothing and leaves Current_Point where it was.
        If CK_SL_TK = 0 Then Exit Sub
        Dim X As Decimal = Current_Point.X
        Dim Y As Decimal = Current_Point.Y
        Dim Y_Temp As Decimal = Y
        Dim Mass As Decimal = TK_Listc(CK_ID).D_Fi / 1000
        'Store Mass each Fi to Tong Ket thep
        Dim Total_Mass_Array(0 To 10) As Decimal
        ' Slots 1 to 10 are used (slot 0 is never used), so at most ten distinct diameters fit in
        ' one group.
        Dim Total_Mass_Fi_Array(0 To 10) As Integer
        Dim Total_Mass_Index As Integer = 0
        Dim SL_row As Integer = 0
        For ID As Integer = 1 To CK_SL_TK
            Dim tName As String = TK_Listc(CK_ID + ID).B_Name
            Dim tType As Integer = TK_Listc(CK_ID + ID).C_Type
            Dim tD As Integer = TK_Listc(CK_ID + ID).D_Fi
            Dim tSL As Integer = TK_Listc(CK_ID + ID).E_SL
            Dim tL1 As Integer = TK_Listc(CK_ID + ID).F_L1
            Dim tL2 As Integer = TK_Listc(CK_ID + ID).G_L2
            Dim tL3 As Integer = TK_Listc(CK_ID + ID).H_L3
            Dim tL4 As Integer = TK_Listc(CK_ID + ID).I_L4
            Dim tL5 As Integer = TK_Listc(CK_ID + ID).J_L5
            Dim tL6 As Integer = TK_Listc(CK_ID + ID).K_L6
            Dim tL7 As Integer = TK_Listc(CK_ID + ID).L_L7
            Dim tM As Integer = TK_Listc(CK_ID + ID).M_M
            Dim tR As Integer = TK_Listc(CK_ID + ID).N_R
            Dim tD1 As Integer = TK_Listc(CK_ID + ID).P_D
            Dim tH As Integer = TK_Listc(CK_ID + ID).Q_H
            ' The header's multiplier, passed to every wrapper as CK_Num.
            Dim tSLCK As Integer = TK_Listc(CK_ID).E_SL
            Select Case tType
                Case 29, 37, 40
                    ' These types take two row heights; with types 1, 29, 5 in order, the rows end
                    ' at Y minus 90, 270 and 360.
                    SL_row += 2
                Case Else
                    SL_row += 1
            End Select
            ' The block for each detail is inserted at the bottom of its row.
            Y_Temp = Y - SL_row * SYS_TK_ROW_HEIGHTc
            'New: Add line block
            If ID < CK_SL_TK Then
                ' The last detail gets no separator here, because the full-width line drawn after
                ' the loop closes it.
                Add_Linec(X + 150, Y_Temp, X + 250, Y_Temp, LA_BT())
                Add_Linec(X + 855, Y_Temp, X + 1890, Y_Temp, LA_BT())
            End If
            Select Case tType 'Insert Detail Attributes
                Case 1
                    ' Names are trimmed before they become the SH attribute.
                    Add_TK_Type1_Ex(X + 150, Y_Temp, tName.Trim, tL2, tD, tSL, tSLCK)
                Case 3
                    Add_TK_Type3_Ex(X + 150, Y_Temp, tName.Trim, tL2, tM, tD, tSL, tSLCK)
                Case 5
                    Add_TK_Type5_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tD, tSL, tSLCK)
                Case 8
                    Add_TK_Type8_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 12
                    Add_TK_Type12_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tM, tD, tSL, tSLCK)
                Case 13
                    Add_TK_Type13_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tM, tD, tSL, tSLCK)
                Case 15
                    Add_TK_Type15_Ex(X + 150, Y_Temp, tName.Trim, tD1, tM, tD, tSL, tSLCK)
                Case 16
                    Add_TK_Type16_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 17
                    Add_TK_Type17_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tD, tSL, tSLCK)
                Case 20
                    Add_TK_Type20_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 21
                    Add_TK_Type21_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tL4, tL5, tD, tSL, tSLCK)
                Case 23
                    Add_TK_Type23_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tL4, tD, tSL, tSLCK)
                Case 24
                    Add_TK_Type24_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tL4, tD, tSL, tSLCK)
                Case 27
                    Add_TK_Type27_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 29
                    Add_TK_Type29_Ex(X + 150, Y_Temp, tName.Trim, tL1, tM, tH, tD, tSL, tSLCK)
                Case 37
                    Add_TK_Type37_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 38
                    Add_TK_Type38_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tL3, tD, tSL, tSLCK)
                Case 40
                    Add_TK_Type40_Ex(X + 150, Y_Temp, tName.Trim, tL1, tL2, tR, tD, tSL, tSLCK)

                ' These types match but call no wrapper, so no block is drawn for them, although
                ' their rows still take height.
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
            'Add TL to Total_Mass_Array
            Dim TL As Decimal = Get_TK_TL(CK_ID + ID)
            ' The same lap correction the wrappers apply, so the total uses the corrected length.
            TL = Hieu_Chinh_Chieu_Daic(TL, tD)
            ' For L2 3000, diameter 16, count 4 and multiplier 2, this is 3000 times 1.578336256
            ' divided by 1000 times 8, about 37.88, the same as the wrapper's TL.
            Dim Mass_Current_Line As Decimal = (TL * Fi_To_Mass(tD)) / 1000 * TK_Listc(CK_ID + ID).E_SL * TK_Listc(CK_ID).E_SL
            Dim Found_Mass_Fi As Boolean = False
            ' Linear search of the diameters seen so far; a repeated diameter adds to its existing
            ' total.
            For j As Integer = 1 To Total_Mass_Index
                If tD = Total_Mass_Fi_Array(j) Then
                    'add TL to added mass of same fi
                    Total_Mass_Array(j) += Mass_Current_Line
                    Found_Mass_Fi = True
                    Exit For
                End If
            Next
            If Found_Mass_Fi = False Then         'Add new Fi mass row
                Total_Mass_Index += 1
                Total_Mass_Fi_Array(Total_Mass_Index) = tD
                Total_Mass_Array(Total_Mass_Index) = Mass_Current_Line
            End If
        Next

        'Add "Tong ket thep on title"
        Add_Linec(X + 250, Y, X + 250, Y_Temp, LA_BT())
        ' Interior column lines run from the group top to the last detail row's bottom, not
        ' through the summary row.
        Add_Linec(X + 855, Y, X + 855, Y_Temp, LA_BT())
        Add_Linec(X + 980, Y, X + 980, Y_Temp, LA_BT())
        Add_Linec(X + 1200, Y, X + 1200, Y_Temp, LA_BT())
        Add_Linec(X + 1325, Y, X + 1325, Y_Temp, LA_BT())
        Add_Linec(X + 1450, Y, X + 1450, Y_Temp, LA_BT())
        Add_Linec(X + 1670, Y, X + 1670, Y_Temp, LA_BT())

        'Sort fi
        For i As Integer = 1 To Total_Mass_Index - 1
            For j As Integer = i + 1 To Total_Mass_Index
                If Total_Mass_Fi_Array(i) > Total_Mass_Fi_Array(j) Then
                    Dim tempfi As Integer = Total_Mass_Fi_Array(i)
                    Dim tempmass As Decimal = Total_Mass_Array(i)
                    Total_Mass_Fi_Array(i) = Total_Mass_Fi_Array(j)
                    Total_Mass_Array(i) = Total_Mass_Array(j)
                    Total_Mass_Fi_Array(j) = tempfi
                    Total_Mass_Array(j) = tempmass
                End If
            Next
        Next

        ' This line closes the last detail row and opens the summary row beneath it.
        Add_Linec(X + 150, Y_Temp, X + 1890, Y_Temp, LA_BT())
        Add_Text_L_SMTextc_with_Height_Layer(X + 170, Y_Temp - 74, "Tổng hợp thép theo đường kính (kg):", 25, LA_TEXT())
        If Total_Mass_Index < 6 Then
            For ix As Integer = 1 To Total_Mass_Index
                ' "%%c" is AutoCAD's diameter-symbol code, so each item shows the diameter mark,
                ' the diameter and the mass rounded to one decimal.
                Dim msText As String = "%%c" & Total_Mass_Fi_Array(ix).ToString.Trim & ": " & Math.Round(Total_Mass_Array(ix), 1).ToString.Trim
                Add_Text_L_SMTextc_with_Height_Layer(X + 650 + (ix - 1) * 220, Y_Temp - 74, msText, 25, LA_TEXT())
            Next
        Else
            For ix As Integer = 1 To 5
                Dim msText As String = "%%c" & Total_Mass_Fi_Array(ix).ToString.Trim & ": " & Math.Round(Total_Mass_Array(ix), 1).ToString.Trim
                Add_Text_L_SMTextc_with_Height_Layer(X + 650 + (ix - 1) * 220, Y_Temp - 43, msText, 25, LA_TEXT())
            Next
            For ix As Integer = 1 To Total_Mass_Index - 5
                Dim msText As String = "%%c" & Total_Mass_Fi_Array(ix + 5).ToString.Trim & ": " & Math.Round(Total_Mass_Array(ix + 5), 1).ToString.Trim
                Add_Text_L_SMTextc_with_Height_Layer(X + 650 + (ix - 1) * 220, Y_Temp - 83, msText, 25, LA_TEXT())
            Next
        End If

        'Add CK_Name
        Y_Temp -= SYS_TK_ROW_HEIGHTc
        ' Passing the average of the top and bottom centres the rotated name and count vertically
        ' across the whole group.
        Add_CK_Namec(TK_Listc(CK_ID).B_Name.Trim, TK_Listc(CK_ID).E_SL, X, (Y_Temp + Y) / 2)
        Add_Linec(X, Y_Temp, X + 1890, Y_Temp, LA_BT())

        ' Current_Point is ByRef, so this hands the next group its starting corner.
        Current_Point = New Point3d(X, Y_Temp, 0)   'return
    End Sub


    ''' <summary>
    ''' Returns the index of the nearest header at or above TK_ID, or 0 when no header lies between
    ''' TK_ID and 1.
    ''' </summary>
    Public Function Return_TK_Last_CK_ID_from_TK_ID(ByVal TK_ID As Integer) As Integer
        Dim Last_TK_ID As Integer = 0
        For idx As Integer = TK_ID To 1 Step -1
            If TK_Listc(idx).A_Symbol = SYS_ID_TK_SYMBOL_01_CKc Then Return idx
        Next
        Return Last_TK_ID
    End Function

    ''' <summary>
    ''' Sets the entry count to zero and overwrites slots 1 to TK_Max_Sizec with a structure whose
    ''' numeric fields are zero and whose name is empty; slot 0 is left unchanged.
    ''' </summary>
    Public Sub Thong_Ke_Clear()
        TK_Numc = 0
        ' A local structure starts with every numeric field zero, so only the symbol and name need
        ' setting.
        Dim tempTKInfo As Thong_Ke_Infoc
        tempTKInfo.A_Symbol = 0
        tempTKInfo.B_Name = ""
        For idx As Integer = 1 To TK_Max_Sizec Step 1
            TK_Listc(idx) = tempTKInfo 'Reset value by default
        Next

    End Sub

#End Region

End Module
