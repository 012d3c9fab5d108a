' Two AutoCAD commands work on rebar schedule block references whose block name starts with "TH."
' followed by a numeric type id. EDD_SXCAD reads the attributes of one selected block into an edit
' form. It then recomputes cut length, total count, total length and weight from the SYS_ values
' read after the form closes, and writes them back. With several blocks selected, it applies
' shared mark, diameter and count overrides to each block, recomputes each length from that
' block's own attributes and numbers the marks from top to bottom. THT_SXCAD reads the DK and TL
' attributes those edits produce, skips overlapping duplicates, totals weight per diameter and
' draws a summary table and a stirrup list at a picked point. The commands share state through
' module-level SYS_ variables, and Get_Points reports a cancelled pick through SYS_GET_OUT rather
' than through its return value.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Public Class clsThongKe
    ''' <summary>
    ''' UsePickSet lets objects selected before the command is entered be available to it. With one
    ''' block, the form is prefilled from that block and every field it shows is written back. With
    ''' several blocks, only the mark, diameter, counts and derived totals change.
    ''' </summary>
    <CommandMethod("EDD_SXCAD", CommandFlags.UsePickSet)> _
    Public Sub Hieu_Chinh_Thong_Ke()
        ' Working values read from a single block's attributes; all start at zero, so a tag the
        ' block lacks leaves zero both in the form and in the formulas below.
        Dim s1, Buoc, dai1, L3, L4, L5, L6, L7, W, r1, D, H, dk, SLA As Decimal
        ' daitt is Int32, so every cut length assigned to it is rounded to a whole number, for
        ' example 3181.1 becomes 3181.
        Dim daitt As Int32
        ' From here on, a runtime error skips to the next statement instead of ending the command.
        ' An Exit Sub before Commit leaves the transaction uncommitted, so disposing it at End
        ' Using discards any changes.
        On Error Resume Next
        ' SYS_Config is reloaded from disk on every run of this command, before the drawing is
        ' touched.
        Call Load_Config()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using Trans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            ' Both branches below work from this id collection; an empty selection goes straight
            ' to the closing message and commit.
            Dim Sset As ObjectIdCollection = Get_Selection()
            If Sset.Count > 0 Then
                If Sset.Count = 1 Then
                    Dim idBrf As ObjectId = Sset(0)
                    ' The single selected id is opened as a block reference, and its block table
                    ' record supplies the name that carries the type id.
                    Dim acBlkRef As BlockReference = Trans.GetObject(idBrf, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord = Trans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                    Dim TenBlock As String
                    TenBlock = acBlkTblRec.Name
                    ' The type id is the block name after its first three characters, parsed with
                    ' Val, so "TH.14" gives 14; it is stored in the shared SYS_TkID before the
                    ' prefix is checked.
                    SYS_TkID = Val(Right(TenBlock, Len(TenBlock) - 3))
                    ' Only names beginning "TH." are accepted; any other block ends the command
                    ' with an error box and nothing written.
                    If Left(TenBlock, 3) <> "TH." Then
                        MsgBox("Block bạn chọn không hợp lệ!", vbCritical, "Lỗi:")
                        Exit Sub
                    End If

                    Dim Col1 As AttributeCollection
                    Dim Col2 As String
                    Dim A, A1, A2 As Decimal
                    Col1 = acBlkRef.AttributeCollection
                    Col2 = ""
                    ' Each attribute is matched by tag; a repeated tag overwrites the earlier
                    ' value, and tags not listed are ignored.
                    For Each id As ObjectId In Col1
                        Dim acAttRef As AttributeReference = TryCast(Trans.GetObject(id, OpenMode.ForRead), AttributeReference)
                        Dim Ten1, Ten2 As String
                        Ten1 = acAttRef.Tag
                        Ten2 = acAttRef.TextString
                        ' Type 67 keeps its pitch and multiplier in BUOC and SV, every other type
                        ' in L1 and SL1, so both end up in Buoc and s1.
                        Select Case SYS_TkID
                            Case 67
                                If Ten1 = "BUOC" Then Buoc = Val(Ten2)
                                If Ten1 = "SV" Then s1 = Val(Ten2)
                            Case Else
                                If Ten1 = "L1" Then Buoc = Val(Ten2)
                                If Ten1 = "SL1" Then s1 = Val(Ten2)
                        End Select
                        If Ten1 = "SH" Then Col2 = Ten2
                        If Ten1 = "DK" Then dk = Val(Ten2)
                        If Ten1 = "L2" Then dai1 = Val(Ten2)
                        If Ten1 = "L3" Then L3 = Val(Ten2)
                        If Ten1 = "L4" Then L4 = Val(Ten2)
                        If Ten1 = "L5" Then L5 = Val(Ten2)
                        If Ten1 = "L6" Then L6 = Val(Ten2)
                        If Ten1 = "L7" Then L7 = Val(Ten2)
                        If Ten1 = "M" Then W = Val(Ten2)
                        If Ten1 = "R" Then r1 = Val(Ten2)
                        If Ten1 = "D" Then D = Val(Ten2)
                        If Ten1 = "H" Then H = Val(Ten2)
                        If Ten1 = "A" Then A = Val(Ten2)
                        If Ten1 = "A1" Then A1 = Val(Ten2)
                        If Ten1 = "A2" Then A2 = Val(Ten2)
                        If Ten1 = "SLA" Then SLA = Val(Ten2)
                        ' DAI holds the stored cut length; it is shown only for type 1, and if the
                        ' id has no formula below it stays as the result.
                        If Ten1 = "DAI" Then daitt = Val(Ten2)
                    Next
                    '****************************************
                    SYS_SLCK = SLA / s1
                    ' Every type shows mark, diameter and per-member count; the member count box
                    ' shows the truncated quotient, so SLA 25 over SL1 4 shows 6.
                    Dim frm_edti As New frm_edit_tk
                    frm_edti.txtSH.Text = Col2
                    frm_edti.txtDK.Text = dk
                    frm_edti.txtSL1.Text = s1
                    frm_edti.txtSLCK.Text = Int(SLA / s1)

                    ' The form layout depends on the type id. In every case, the true flags passed
                    ' to Control_Enable sit at the same positions as the boxes that case fills, in
                    ' the order L1 to L7, M, R, D, H, and the last three flags are always False.
                    ' Ids not listed get only the common boxes.
                    Select Case SYS_TkID
                        Case 1 'TK_01
                            Call Control_Enable(frm_edti, False, True, False, False, False, False, False, False, False, False, False, False, False, False)
                            ' Type 1 fills the L2 box from the stored DAI value rather than from
                            ' the L2 attribute.
                            frm_edti.txtL2.Text = daitt
                            '****************************************
                        Case 2 'TK_02
                            Call Control_Enable(frm_edti, False, True, False, False, False, False, False, False, False, False, False, False, False, False)
                            frm_edti.txtL2.Text = dai1
                        Case 3, 4, 5 'TK_03,04,05
                            Call Control_Enable(frm_edti, False, True, False, False, False, False, False, True, False, False, False, False, False, False)
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtM.Text = W
                        Case 6, 18, 42, 59, 60, 61 'TK_06,18,42,59,60,61
                            Call Control_Enable(frm_edti, True, True, False, False, False, False, False, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                        Case 7, 8, 13, 14, 19, 20 'TK_07,08
                            'TK_13,14,19,20
                            Call Control_Enable(frm_edti, True, True, False, False, False, False, False, True, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtM.Text = W
                        ' This form grouping differs from the length formulas below: 15, 28, 38
                        ' and 43 show the same three boxes as 9 and 10, but their length doubles
                        ' L1 and L2.
                        Case 9, 10, 15, 17, 21, 28, 38, 39, 40, 43, 47, 48, 53, 55, 62, 63, 64 'TK_09,10,17,21,39,40,47,48,53,55,62,63,64      
                            Call Control_Enable(frm_edti, True, True, True, False, False, False, False, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                        ' These ids share one layout, but the length below adds M once for 11, 49,
                        ' 54, 56 and 57. It adds M twice for 12, 23, 27, 31 and 58, and 35 uses
                        ' doubled L1 and L2.
                        Case 11, 12, 23, 27, 31, 35, 49, 54, 56, 57, 58
                            '11,12,23,27,35,49,54,56,57,58
                            Call Control_Enable(frm_edti, True, True, True, False, False, False, False, True, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtM.Text = W
                        Case 16
                            Call Control_Enable(frm_edti, False, False, False, False, False, False, False, True, False, True, False, False, False, False)
                            frm_edti.txtD.Text = D
                            frm_edti.txtM.Text = W
                        Case 22
                            Call Control_Enable(frm_edti, True, True, True, True, True, False, False, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtL4.Text = L4
                            frm_edti.txtL5.Text = L5
                        Case 24, 25, 34, 37, 50, 65 'TK_24,25,34,37,50,65
                            Call Control_Enable(frm_edti, True, True, True, True, False, False, False, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtL4.Text = L4
                        Case 26, 32, 44, 51, 52, 66 'TK_26,32,44,51,52,66
                            Call Control_Enable(frm_edti, True, True, True, True, False, False, False, True, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtL4.Text = L4
                            frm_edti.txtM.Text = W
                        Case 29
                            Call Control_Enable(frm_edti, True, False, False, False, False, False, False, True, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtM.Text = W
                        Case 33
                            Call Control_Enable(frm_edti, True, True, False, False, False, False, False, True, True, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtM.Text = W
                            frm_edti.txtR.Text = r1
                        Case 41
                            Call Control_Enable(frm_edti, True, True, False, False, False, False, False, False, True, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtR.Text = r1
                        Case 45
                            Call Control_Enable(frm_edti, True, True, True, True, True, True, False, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtL4.Text = L4
                            frm_edti.txtL5.Text = L5
                            frm_edti.txtL6.Text = L6
                        Case 46
                            Call Control_Enable(frm_edti, True, True, True, True, True, True, True, False, False, False, False, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtL3.Text = L3
                            frm_edti.txtL4.Text = L4
                            frm_edti.txtL5.Text = L5
                            frm_edti.txtL6.Text = L6
                            frm_edti.txtL7.Text = L7
                        Case 30
                            Call Control_Enable(frm_edti, True, False, False, False, False, False, False, True, False, False, True, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtM.Text = W
                            frm_edti.txtH.Text = H
                        Case 36
                            Call Control_Enable(frm_edti, True, True, False, False, False, False, False, True, False, False, True, False, False, False)
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtL2.Text = dai1
                            frm_edti.txtM.Text = W
                            frm_edti.txtH.Text = H

                        Case 67
                            Call Control_Enable(frm_edti, True, False, False, False, False, False, False, False, False, True, False, False, False, False)
                            frm_edti.txtSL1.Text = s1
                            frm_edti.txtL1.Text = Buoc
                            frm_edti.txtD.Text = D
                            ' Type 67 stores SL1 as 1, so SLA is the member count (SLA = 1 x SLCK).
                            frm_edti.txtSLCK.Text = SLA
                    End Select
                    ' ShowModalDialog blocks until the form closes; an empty SYS_Dialog_Reponse
                    ' afterwards ends the command with nothing written.
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_edti)
                    If SYS_Dialog_Reponse = "" Then
                        Exit Sub
                    Else
                        ' The cut length is rebuilt from the SYS_ values read after the form
                        ' closes, not from the attributes read above. For example, ids 8 and 20
                        ' with L1 200, L2 1000 and M 100 give 200 + 1000 + 2 × 100 = 1400.
                        Select Case SYS_TkID
                            ' Ids 1 and 2 take L2 unchanged; an id with no case here leaves daitt
                            ' at the DAI value read earlier.
                            Case 1, 2 : daitt = SYS_L2
                            Case 3, 4, 5 : daitt = CDbl(SYS_L2 + 2 * SYS_M)
                            Case 6, 18, 59, 60, 61 : daitt = CDbl(SYS_L1 + SYS_L2)
                            Case 42 : daitt = CDbl(2 * SYS_L1 + SYS_L2)
                            Case 7, 19 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_M)
                            Case 8, 20 : daitt = CDbl(SYS_L1 + SYS_L2 + 2 * SYS_M)
                            Case 13 : daitt = CDbl(SYS_L1 + 2 * SYS_L2 + 2 * SYS_M)
                            Case 14 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M)
                            Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3)
                            Case 15, 28, 38, 43 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + SYS_L3)
                            Case 11, 49, 54, 56, 57 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + SYS_M)
                            Case 12, 23, 27, 31, 58 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_M)
                            Case 35 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + SYS_L3 + 2 * SYS_M)
                            ' Circular ids use 3.14 as pi, while type 67 uses Math.PI; D 300 and M
                            ' 100 give 942 + 200 = 1142.
                            Case 16 : daitt = CDbl(3.14 * SYS_D + 2 * SYS_M)
                            Case 22 : daitt = CDbl(SYS_L1 + SYS_L2 + 2 * SYS_L3 + SYS_L4 + SYS_L5)
                            Case 24, 25, 37, 50, 65 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4)
                            Case 34 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_L3 + SYS_L4)
                            Case 26, 32, 52 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + 2 * SYS_M)
                            Case 44, 51, 66 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + SYS_M)
                            Case 29 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_M)
                            Case 33 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M + 3.14 * SYS_R)
                            Case 41 : daitt = CDbl(2 * SYS_L1 + 2 * SYS_L2 + 3.14 * SYS_R)
                            Case 45 : daitt = CDbl(SYS_L1 + SYS_L2 + 2 * SYS_L3 + 2 * SYS_L4 + SYS_L5 + SYS_L6)
                            Case 46 : daitt = CDbl(SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_L4 + 2 * SYS_L5 + SYS_L6 + SYS_L7)
                            Case 30 : daitt = CDbl(4 * SYS_L1 + 2 * SYS_M)
                            Case 36 : daitt = CDbl(SYS_L1 + 2 * SYS_L2 + 2 * SYS_M)
                            ' The type 67 length is one turn's hypotenuse, sqrt((pi × D)² + L1²),
                            ' times SYS_SL1. For example, D 100 and L1 50 give about 318.1 per
                            ' turn, and with SYS_SL1 10 that is 3181.1, stored as 3181.
                            Case 67 : daitt = CDbl(Pow(SYS_D ^ 2 * PI ^ 2 + SYS_L1 ^ 2, 0.5) * SYS_SL1)
                        End Select
                        ' The length goes to Hieu_Chinh_Chieu_Daitk together with the diameter,
                        ' and its result replaces daitt before any total uses it.
                        daitt = Hieu_Chinh_Chieu_Daitk(daitt, SYS_DK)
                        ' The total count is per-member count times member count.
                        SLA = CDbl(SYS_SL1 * SYS_SLCK)
                        ' For type 67 the product is replaced by the member count alone, matching
                        ' the SL1 value of 1 written below.
                        If SYS_TkID = 67 Then SLA = CDbl(1 * SYS_SLCK)
                        Dim daituon, ttluon As Decimal
                        ' Total length is daitt times SLA over 1000, and weight is diameter
                        ' squared times 0.006165376 times that total. For example, daitt 1500, SLA
                        ' 20 and DK 12 give 30, then 144 × 0.006165376 × 30 = 26.634, written as
                        ' 26.63.
                        daituon = daitt * SLA / 1000
                        ttluon = SYS_DK ^ 2 * 0.006165376 * daituon
                        ' An empty mark from the form keeps the mark read from the block.
                        If SYS_SH = "" Then SYS_SH = Col2
                        '****************************************
                        For Each id As ObjectId In Col1
                            Dim acAttRef As AttributeReference = TryCast(Trans.GetObject(id, OpenMode.ForWrite), AttributeReference)
                            Dim Ten1, Ten2 As String
                            Ten1 = acAttRef.Tag
                            Ten2 = acAttRef.TextString
                            Select Case SYS_TkID
                                Case 67
                                    ' For type 67 the SL1 attribute is forced to 1 and the form's
                                    ' count goes into SV, matching how the length and SLA were
                                    ' computed above.
                                    If Ten1 = "SL1" Then acAttRef.TextString = 1
                                    If Ten1 = "BUOC" Then acAttRef.TextString = SYS_L1
                                    If Ten1 = "SV" Then acAttRef.TextString = SYS_SL1
                                Case Else
                                    If Ten1 = "SL1" Then acAttRef.TextString = SYS_SL1
                                    If Ten1 = "L1" Then acAttRef.TextString = SYS_L1
                            End Select
                            If Ten1 = "SH" Then acAttRef.TextString = SYS_SH
                            If Ten1 = "DK" Then acAttRef.TextString = SYS_DK
                            If Ten1 = "L2" Then acAttRef.TextString = SYS_L2
                            If Ten1 = "L3" Then acAttRef.TextString = SYS_L3
                            If Ten1 = "L4" Then acAttRef.TextString = SYS_L4
                            If Ten1 = "L5" Then acAttRef.TextString = SYS_L5
                            If Ten1 = "L6" Then acAttRef.TextString = SYS_L6
                            If Ten1 = "L7" Then acAttRef.TextString = SYS_L7
                            If Ten1 = "M" Then acAttRef.TextString = SYS_M
                            If Ten1 = "R" Then acAttRef.TextString = SYS_R
                            If Ten1 = "D" Then acAttRef.TextString = SYS_D
                            If Ten1 = "H" Then acAttRef.TextString = SYS_H
                            If Ten1 = "A" Then acAttRef.TextString = SYS_A
                            If Ten1 = "A1" Then acAttRef.TextString = SYS_A1
                            If Ten1 = "A2" Then acAttRef.TextString = SYS_A2
                            If Ten1 = "DAI" Then acAttRef.TextString = daitt
                            If Ten1 = "SLA" Then acAttRef.TextString = SLA
                            ' DT and TL are rounded to two decimals only as they are written; the
                            ' variables keep full precision.
                            If Ten1 = "DT" Then acAttRef.TextString = Math.Round(daituon, 2)
                            If Ten1 = "TL" Then acAttRef.TextString = Math.Round(ttluon, 2)
                        Next
                    End If
                Else
                    ' With several blocks, the form opens empty and its values act as overrides
                    ' applied to every block.
                    Dim Tket As New frm_edit_tk
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Tket)
                    If SYS_Dialog_Reponse = "" Then Exit Sub
                    ' There is nothing to apply when the mark is blank and the diameter and both
                    ' counts are zero.
                    If SYS_SH = "" And SYS_DK = 0 And SYS_SL1 = 0 And SYS_SLCK = 0 Then Exit Sub
                    ' Holds the Y positions of every selected reference from index 1 up, using
                    ' indices 1 to 1000; index 0 is unused.
                    Dim mang(1000) As Decimal
                    Dim sao As Int32 = 0
                    Dim time1 As Decimal
                    For Each id As ObjectId In Sset
                        Dim acBlkRef As BlockReference = Trans.GetObject(id, OpenMode.ForRead)
                        sao += 1
                        mang(sao) = acBlkRef.Position.Y
                    Next
                    ' An exchange sort puts the largest Y first, so mang(1) is the topmost block
                    ' and rank k counts downward.
                    For b As Int32 = 1 To sao - 1
                        For a As Int32 = b + 1 To sao
                            If mang(b) < mang(a) Then
                                time1 = mang(b)
                                mang(b) = mang(a)
                                mang(a) = time1
                            End If
                        Next a
                    Next b
                    ' Each reference is handled on its own; references without the "TH." prefix
                    ' are passed over but still hold a rank in mang.
                    For Each idBrf As ObjectId In Sset
                        Dim acBlkRef As BlockReference = Trans.GetObject(idBrf, OpenMode.ForRead)
                        Dim acBlkTblRec As BlockTableRecord = Trans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                        Dim TenBlock As String
                        TenBlock = acBlkTblRec.Name
                        SYS_TkID = Val(Right(TenBlock, Len(TenBlock) - 3))
                        If Left(TenBlock, 3) <> "TH." Then Continue For
                        Dim Col1 As AttributeCollection
                        Col1 = acBlkRef.AttributeCollection
                        ' This block's attribute values are Int32, so Val results are rounded to
                        ' whole numbers on assignment.
                        Dim dk_tk, Slact, SLA_tk, L1_tk, L2_tk, L3_tk, L4_tk, L5_tk, L6_tk, L7_tk, W_tk, R_tk, D_tk, H_tk, A_tk, A1_tk, A2_tk, BUOC_tk, SV_tk As Int32
                        For Each id As ObjectId In Col1
                            Dim acAttRef As AttributeReference = TryCast(Trans.GetObject(id, OpenMode.ForRead), AttributeReference)
                            Dim Ten1, Ten2 As String
                            Ten1 = acAttRef.Tag
                            Ten2 = acAttRef.TextString
                            If Ten1 = "DK" Then dk_tk = Val(Ten2)
                            If Ten1 = "SL1" Then Slact = Val(Ten2)
                            If Ten1 = "SLA" Then SLA_tk = Val(Ten2)
                            If Ten1 = "L1" Then L1_tk = Val(Ten2)
                            If Ten1 = "L2" Then L2_tk = Val(Ten2)
                            If Ten1 = "L3" Then L3_tk = Val(Ten2)
                            If Ten1 = "L4" Then L4_tk = Val(Ten2)
                            If Ten1 = "L5" Then L5_tk = Val(Ten2)
                            If Ten1 = "L6" Then L6_tk = Val(Ten2)
                            If Ten1 = "L7" Then L7_tk = Val(Ten2)
                            If Ten1 = "M" Then W_tk = Val(Ten2)
                            If Ten1 = "R" Then R_tk = Val(Ten2)
                            If Ten1 = "D" Then D_tk = Val(Ten2)
                            If Ten1 = "H" Then H_tk = Val(Ten2)
                            If Ten1 = "A" Then A_tk = Val(Ten2)
                            If Ten1 = "A1" Then A1_tk = Val(Ten2)
                            If Ten1 = "A2" Then A2_tk = Val(Ten2)
                            If Ten1 = "BUOC" Then BUOC_tk = Val(Ten2)
                            If Ten1 = "SV" Then SV_tk = Val(Ten2)
                        Next
                        ' The length is recomputed from this block's stored attributes with the
                        ' same formulas as the single-block case, because the form supplies no
                        ' lengths here; id 0 is treated like 1 and 2.
                        Dim Daitt_tk As Int32
                        Select Case SYS_TkID
                            Case 0, 1, 2
                                Daitt_tk = L2_tk
                            Case 3, 4, 5
                                Daitt_tk = CDbl(L2_tk + 2 * W_tk)
                            Case 6, 18, 59, 60, 61
                                Daitt_tk = CDbl(L1_tk + L2_tk)
                            Case 42
                                Daitt_tk = 2 * L1_tk + L2_tk
                            Case 7, 19
                                Daitt_tk = CDbl(L1_tk + L2_tk + W_tk)
                            Case 8, 20
                                Daitt_tk = CDbl(L1_tk + L2_tk + 2 * W_tk)
                            Case 13
                                Daitt_tk = CDbl(L1_tk + 2 * L2_tk + 2 * W_tk)
                            Case 14
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + 2 * W_tk)
                            Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk)
                            Case 15, 28, 38, 43
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + L3_tk)
                            Case 11, 49, 54, 56, 57
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + W_tk)
                            Case 12, 23, 27, 31, 58
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + 2 * W_tk)
                            Case 35
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + L3_tk + 2 * W_tk)
                            Case 16
                                Daitt_tk = CDbl(3.14 * D_tk + 2 * W_tk)
                            Case 22
                                Daitt_tk = CDbl(L1_tk + L2_tk + 2 * L3_tk + L4_tk + L5_tk)
                            Case 24, 25, 37, 50, 65
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + L4_tk)
                            Case 34
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + 2 * L3_tk + L4_tk)
                            Case 26, 32, 52
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + L4_tk + 2 * W_tk)
                            Case 44, 51, 66
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + L4_tk + W_tk)
                            Case 29
                                Daitt_tk = CDbl(2 * L1_tk + 2 * W_tk)
                            Case 33
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + 2 * W_tk + 3.14 * R_tk)
                            Case 41
                                Daitt_tk = CDbl(2 * L1_tk + 2 * L2_tk + 3.14 * R_tk)
                            Case 45
                                Daitt_tk = CDbl(L1_tk + L2_tk + 2 * L3_tk + 2 * L4_tk + L5_tk + L6_tk)
                            Case 46
                                Daitt_tk = CDbl(L1_tk + L2_tk + L3_tk + 2 * L4_tk + 2 * L5_tk + L6_tk + L7_tk)
                            Case 30
                                Daitt_tk = CDbl(4 * L1_tk + 2 * W_tk)
                            Case 36
                                Daitt_tk = CDbl(L1_tk + 2 * L2_tk + 2 * W_tk)
                            Case 67
                                ' Type 67 uses its BUOC and SV attributes where the single-block
                                ' branch used the form's L1 and SL1.
                                Daitt_tk = CDbl(Pow(D_tk ^ 2 * PI ^ 2 + BUOC_tk ^ 2, 0.5) * SV_tk)
                        End Select
                        ' The member count is recovered from stored totals, for example SLA 24
                        ' over SL1 4 gives 6. The next three lines replace diameter, per-member
                        ' count and member count only where the form gave a value above zero.
                        Dim Slck_tk As Int32 = Int(SLA_tk / Slact)
                        If SYS_DK > 0 Then dk_tk = SYS_DK
                        If SYS_SL1 > 0 Then Slact = SYS_SL1
                        If SYS_SLCK > 0 Then Slck_tk = SYS_SLCK
                        ' The override diameter is applied before the length correction, so the
                        ' corrected length matches the new diameter.
                        Daitt_tk = Hieu_Chinh_Chieu_Daitk(Daitt_tk, dk_tk)
                        ' Totals are then rebuilt as in the single-block case: count, length over
                        ' 1000, and weight from the squared diameter.
                        SLA_tk = CDbl(Slact * Slck_tk)
                        Dim L_tk As Decimal = CDbl(Daitt_tk * SLA_tk) / 1000
                        Dim TL_tk As Decimal = dk_tk ^ 2 * 0.006165376 * L_tk
                        For Each id As ObjectId In Col1
                            Dim acAttRef As AttributeReference = TryCast(Trans.GetObject(id, OpenMode.ForWrite), AttributeReference)
                            Dim Ten1 = acAttRef.Tag
                            ' Marks are renumbered only when the form gave a mark. A block whose Y
                            ' matches rank k gets Val(SYS_SH) + k - 1, so with mark 5 the topmost
                            ' block gets 5 and the third from the top gets 7.
                            If Ten1 = "SH" And SYS_SH <> "" Then
                                For k As Int32 = 1 To sao
                                    ' Positions are compared after Int, so blocks whose Y has the
                                    ' same whole part take the next unused matching rank in turn.
                                    If Int(acBlkRef.Position.Y) = CDbl(Int(mang(k))) Then
                                        acAttRef.TextString = Val(SYS_SH) + k - 1
                                        mang(k) = Decimal.MinValue
                                        Exit For
                                    End If
                                Next k
                            End If
                            ' Only SH and these six tags are written here; lengths and the other
                            ' form fields stay as stored in each block.
                            If Ten1 = "DK" Then acAttRef.TextString = dk_tk
                            If Ten1 = "DAI" Then acAttRef.TextString = Daitt_tk
                            If Ten1 = "SL1" Then acAttRef.TextString = Slact
                            If Ten1 = "SLA" Then acAttRef.TextString = SLA_tk
                            If Ten1 = "DT" Then acAttRef.TextString = Math.Round(L_tk, 2)
                            If Ten1 = "TL" Then acAttRef.TextString = Math.Round(TL_tk, 2)

                        Next
                    Next
                End If
            End If
            ' Every path that does not Exit Sub reaches here, including an empty selection, and
            ' Commit makes the attribute writes permanent.
            ed.WriteMessage("Thanks for using!")
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Reads SYS_Config as one Random-mode record of length Len(SYS_Config) from a file in the
    ''' application path, so a single FileGet fills the whole structure.
    ''' </summary>
    Sub Load_Config()
        Dim TepTinNgheo As String = molFunc.Return_App_Path()
        Dim TepCauHinh As String = TepTinNgheo & "tkt.arx"
        Dim SoTep As Integer = FreeFile()
        ' On a read failure the file is closed and deleted, so the next run finds no file and
        ' takes the default path below.
        If File.Exists(TepCauHinh) Then
            Try
                FileOpen(SoTep, TepCauHinh, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(SYS_Config))
                FileGet(SoTep, SYS_Config)
                FileClose(SoTep)
                ' A successful load returns here, so the line after the Try runs only when the
                ' file is missing or could not be read.
                Exit Sub
            Catch ex As System.Exception
                FileClose(SoTep)
                File.Delete(TepCauHinh)
            End Try
        End If
        ' Without a loaded file, only this SYS_Configtk field is set, from Neo_thep_MD.
        SYS_Configtk.A_Chieu_dai_noi_chongtk = mdl_setup_sxcad.Neo_thep_MD()
    End Sub
    ''' <summary>
    ''' Totals the selected "TH." blocks by diameter from their stored DK and TL attributes,
    ''' collects type 14 stirrups by size, and draws the results at a picked point.
    ''' </summary>
    <CommandMethod("THT_SXCAD")> Sub TongHopThep()
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Parallel arrays used from index 1: arrDK(i) is a diameter and arrTL(i) is its summed
            ' weight, and soLoaiThep counts the filled slots, at most 20.
            Dim arrDK(20), arrTL(20) As Decimal ' Mảng lưu Đường kính và Tổng trọng lượng
            Dim soLoaiThep As Integer = 0
            ' Four lists for type 14 stirrups (diameter, L1, L2 and summed SLA count) kept in step
            ' by index.
            Dim listDaiD, listDaiR, listDaiC, listDaiLoai As New List(Of Decimal)
            Dim chieuCaoChu As Decimal = 0

            ' The flag is cleared first, so only a set made during Khoi_Tao_sxcad stops the
            ' command.
            SYS_GET_OUT = False
            Call mdl_setup_sxcad.Khoi_Tao_sxcad()
            If SYS_GET_OUT Then Exit Sub

            Using Trans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ' A filter on DXF group 0 with "INSERT" limits the selection to block references.
                Dim filList(0) As TypedValue
                filList.SetValue(New TypedValue(0, "INSERT"), 0)
                Dim SelFilter As New SelectionFilter(filList)
                Dim setRes As PromptSelectionResult = ed.GetSelection(SelFilter)
                Dim selectedObjects As New ArrayList
                ' Returning here leaves the Using block and discards the transaction with nothing
                ' drawn.
                If setRes.Status <> PromptStatus.OK Then Return
                Dim sSet As SelectionSet = setRes.Value
                Dim idArray As ObjectId() = sSet.GetObjectIds()
                Dim soBlockTrung As Integer = 0
                For Each BlockId As ObjectId In idArray
                    Dim acBlkRef As BlockReference = Trans.GetObject(BlockId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord = Trans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                    Dim thisBlockName As String = acBlkTblRec.Name

                    ' A dynamic block reference points at an anonymous block record, so the name
                    ' is taken from its dynamic block definition to keep the "TH." test working.
                    If acBlkRef.IsDynamicBlock Then
                        Dim dynBlockRecord As BlockTableRecord = Trans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                        thisBlockName = dynBlockRecord.Name
                    End If

                    If Left(thisBlockName, 3) <> "TH." Then Continue For

                    Dim attCollection = acBlkRef.AttributeCollection
                    Dim dkThu As Decimal = 0, tlThu As Decimal = 0, cao1 As Decimal = 0, dai1 As Decimal = 0, sla1 As Decimal = 0 ' Khai báo thêm các biến lưu dữ liệu

                    For Each attRefId As ObjectId In attCollection
                        Dim attRef As AttributeReference =
                        Trans.GetObject(attRefId, OpenMode.ForRead)
                        ' chieuCaoChu ends as the height of the last attribute read on this block
                        ' and sets the duplicate tolerance below.
                        chieuCaoChu = attRef.Height
                        Select Case attRef.Tag
                            Case "DK" : dkThu = Val(attRef.TextString)
                            Case "TL" : tlThu = Val(attRef.TextString)
                            Case "L1" : cao1 = Val(attRef.TextString)               '**************************
                            Case "L2" : dai1 = Val(attRef.TextString)               '**************************
                            Case "SLA" : sla1 = Val(attRef.TextString)
                        End Select
                    Next

                    ' ==== (KIỂM TRA BLOCK TRÙNG LẶP) ====
                    Dim locationPoint As Point3d
                    locationPoint = acBlkRef.Position
                    Dim isDuplicate As Boolean = False
                    Dim selectedObjectsCount As Integer = selectedObjects.Count
                    ' A block is a duplicate when an earlier kept block lies within 0.2 times the
                    ' text height in both X and Y, so height 25 gives 5 units. Duplicates are
                    ' counted, reported at the end and left out of every total.
                    For i As Integer = 1 To selectedObjectsCount
                        Dim selectedLocation As Point3d =
                        selectedObjects(i - 1)
                        If Abs(locationPoint.X - selectedLocation.X) < 0.2 * chieuCaoChu And
                        Abs(locationPoint.Y - selectedLocation.Y) < 0.2 * chieuCaoChu Then
                            soBlockTrung += 1
                            isDuplicate = True
                            Exit For
                        End If
                    Next

                    ' Only kept blocks join selectedObjects, so each block is compared against
                    ' kept blocks alone.
                    If isDuplicate Then Continue For
                    selectedObjects.Add(locationPoint)
                    ' ==== (GỘP NHÓM BLOCK) ====
                    Dim daThem As Boolean = False
                    ' Weight adds into the slot with an equal diameter. A new diameter takes the
                    ' next slot only while fewer than 20 are filled, so later new diameters add
                    ' nothing.
                    For i As Integer = 1 To soLoaiThep
                        If dkThu = arrDK(i) Then
                            arrTL(i) += tlThu
                            daThem = True
                            Exit For
                        End If
                    Next
                    If Not daThem Then
                        If soLoaiThep < 20 Then
                            soLoaiThep += 1
                            arrDK(soLoaiThep) = dkThu
                            arrTL(soLoaiThep) = tlThu
                        End If
                    End If

                    ' The type id is parsed as in EDD_SXCAD from the fourth character on, so
                    ' "TH.14" gives 14. Only type 14 with L1 and L2 both above zero is listed, and
                    ' entries with equal diameter, L1 and L2 merge by adding SLA.
                    Dim currentBlockNum As Integer = Val(Mid(thisBlockName, 4))
                    If currentBlockNum = 14 Then
                        If cao1 > 0 And dai1 > 0 Then
                            Dim isDuplicateThep As Boolean = False

                            For i As Integer = 0 To listDaiD.Count - 1
                                If dkThu = listDaiD(i) AndAlso cao1 = listDaiR(i) AndAlso dai1 = listDaiC(i) Then

                                    listDaiLoai(i) += sla1
                                    isDuplicateThep = True
                                    Exit For
                                End If
                            Next

                            If Not isDuplicateThep Then
                                listDaiD.Add(dkThu)
                                listDaiR.Add(cao1)
                                listDaiC.Add(dai1)
                                listDaiLoai.Add(sla1)
                            End If
                        End If
                    End If
                    ' ============================================================
                Next

                ' An exchange sort puts diameters in ascending order, moving each weight with its
                ' diameter.
                For i As Integer = 1 To soLoaiThep - 1
                    For j As Integer = i + 1 To soLoaiThep
                        If arrDK(i) > arrDK(j) Then
                            Dim tempDK As Decimal = arrDK(i)
                            Dim tempTL As Decimal = arrTL(i)
                            arrDK(i) = arrDK(j)
                            arrTL(i) = arrTL(j)
                            arrDK(j) = tempDK
                            arrTL(j) = tempTL
                        End If
                    Next
                Next

                SYS_GET_OUT = False
                ' A cancelled pick sets SYS_GET_OUT and ends the command before anything is drawn.
                Dim Center_Point As Point3d = Get_Points("Chọn điểm chèn kết quả: ")
                If SYS_GET_OUT = True Then Exit Sub
                Dim x_toa_do, y_toa_do As Decimal
                x_toa_do = Center_Point.X
                y_toa_do = Center_Point.Y
                Dim str1, str2, str3 As String
                str1 = "" : str2 = "" : str3 = ""

                Dim tong_1 As Decimal = 0
                Dim tong_2 As Decimal = 0
                Dim tong_3 As Decimal = 0

                ' One column per diameter, 200 units wide; maSoBang is its text X, for example x +
                ' 500 for the first column and x + 700 for the second. The outer frame and row
                ' lines are redrawn with the same arguments on every pass.
                For j As Integer = 1 To soLoaiThep
                    Dim dkHienTai As Decimal = arrDK(j)
                    Dim tlHienTai As Decimal = arrTL(j)
                    Dim maSoBang As Decimal = x_toa_do + 500 + (j - 1) * 200

                    Call mdl_ve.Addline1(-50, 50, -50, -350, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420, 50, 420, -350, LA_KHAC, x_toa_do, y_toa_do)

                    Call mdl_ve.Addline1(-50, 50, 420, 50, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(-50, -50, 420, -50, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(-50, -150, 420, -150, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(-50, -250, 420, -250, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(-50, -350, 420, -350, LA_KHAC, x_toa_do, y_toa_do)

                    ' Column j's right border and its five row segments span 420 + 200(j - 1) to
                    ' 420 + 200j in the first arguments passed to Addline1 with the picked point.
                    Call mdl_ve.Addline1(420 + 200 * j, 50, 420 + 200 * j, -350, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420 + 200 * (j - 1), 50, 420 + 200 * j, 50, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420 + 200 * (j - 1), -50, 420 + 200 * j, -50, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420 + 200 * (j - 1), -150, 420 + 200 * j, -150, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420 + 200 * (j - 1), -250, 420 + 200 * j, -250, LA_KHAC, x_toa_do, y_toa_do)
                    Call mdl_ve.Addline1(420 + 200 * (j - 1), -350, 420 + 200 * j, -350, LA_KHAC, x_toa_do, y_toa_do)
                    Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do, "Đường kính thép (mm):", 25, LA_TEXT)
                    ' %%c is the AutoCAD text control code for the diameter symbol, placed before
                    ' the value.
                    Call Add_Text_L_SMText2_32(maSoBang, y_toa_do, "%%c" & dkHienTai.ToString.Trim, 25, LA_TEXT)

                    Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 100, "Trọng lượng thép (kg):", 25, LA_TEXT)
                    Call Add_Text_L_SMText2_32(maSoBang, y_toa_do - 100, Math.Round(tlHienTai, 2).ToString.Trim, 25, LA_TEXT)

                    Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 200, "Chiều dài thép (m):", 25, LA_TEXT)
                    Dim chieudai As Decimal = 0
                    ' Length comes from weight as weight over 0.0007854 × d² × 7.85, so d 12 and
                    ' weight 100 give 100 / 0.88782 ≈ 112.64. The d > 0 test keeps a zero diameter
                    ' from dividing, and its length stays 0.
                    If dkHienTai > 0 Then chieudai = Math.Round(tlHienTai / (0.0007854 * dkHienTai ^ 2 * 7.85), 2)

                    ' The length text is drawn only for diameters of 10 and above.
                    If dkHienTai >= 10 Then
                        Call Add_Text_L_SMText2_32(maSoBang, y_toa_do - 200, chieudai.ToString.Trim, 25, LA_TEXT)
                    End If

                    Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 300, "Số lượng thép 11.7m (cây):", 25, LA_TEXT)
                    ' The piece count is length over 11.7 rounded up, so 112.64 / 11.7 = 9.63
                    ' gives 10; diameters 6 and 8 and a zero length get no count.
                    If dkHienTai <> 6 AndAlso dkHienTai <> 8 Then
                        If chieudai > 0 Then
                            Dim so_luong As Decimal = Math.Ceiling(chieudai / 11.7)
                            Call Add_Text_L_SMText2_32(maSoBang, y_toa_do - 300, so_luong.ToString.Trim, 25, LA_TEXT)
                        End If
                    End If

                    ' --- LOGIC TỔNG HỢP ĐƯỜNG KÍNH ---
                    Dim tl_làm_tròn As Decimal = Math.Round(tlHienTai, 2)
                    ' Each diameter goes into one of three totals. Diameters not listed, such as
                    ' 11, go into none of them. The totals add the two-decimal rounded
                    ' weights.
                    Select Case dkHienTai
                        Case 6
                            tong_1 = tong_1 + tl_làm_tròn
                        Case 8
                            tong_1 = tong_1 + tl_làm_tròn
                        Case 9
                            tong_1 = tong_1 + tl_làm_tròn
                        Case 10
                            tong_1 = tong_1 + tl_làm_tròn

                        Case 12
                            tong_2 = tong_2 + tl_làm_tròn
                        Case 14
                            tong_2 = tong_2 + tl_làm_tròn
                        Case 16
                            tong_2 = tong_2 + tl_làm_tròn
                        Case 18
                            tong_2 = tong_2 + tl_làm_tròn

                        Case 20
                            tong_3 = tong_3 + tl_làm_tròn
                        Case 22
                            tong_3 = tong_3 + tl_làm_tròn
                        Case 25
                            tong_3 = tong_3 + tl_làm_tròn
                        Case 28
                            tong_3 = tong_3 + tl_làm_tròn
                        Case 30
                            tong_3 = tong_3 + tl_làm_tròn
                        Case 32, 36, 40
                            tong_3 = tong_3 + tl_làm_tròn
                    End Select

                    ' The strings are rebuilt on each pass, so after the loop they hold the final
                    ' totals, drawn once at 500, 600 and 700 units below the picked point.
                    str1 = "Tổng hợp thép D<=10: " & tong_1 & " kg"
                    str2 = "Tổng hợp thép D<=18: " & tong_2 & " kg"
                    str3 = "Tổng hợp thép D>18: " & tong_3 & " kg"
                Next j
                Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 500, str1, 25, LA_TEXT)
                Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 600, str2, 25, LA_TEXT)
                Call Add_Text_L_SMText2_32(x_toa_do, y_toa_do - 700, str3, 25, LA_TEXT)

                ' ==== TỔNG HỢP THÉP ĐAI XUỐNG DƯỚI ====
                If listDaiD.Count > 0 Then
                    ' An exchange sort orders stirrups by diameter, then L1, then L2, swapping all
                    ' four lists together so the rows stay aligned.
                    For i As Integer = 0 To listDaiD.Count - 2
                        For j As Integer = i + 1 To listDaiD.Count - 1
                            Dim swap As Boolean = False
                            If listDaiD(i) > listDaiD(j) Then
                                swap = True
                            ElseIf listDaiD(i) = listDaiD(j) Then
                                If listDaiR(i) > listDaiR(j) Then
                                    swap = True
                                ElseIf listDaiR(i) = listDaiR(j) Then
                                    If listDaiC(i) > listDaiC(j) Then swap = True
                                End If
                            End If

                            If swap Then
                                Dim tmpD = listDaiD(i) : listDaiD(i) = listDaiD(j) : listDaiD(j) = tmpD
                                Dim tmpR = listDaiR(i) : listDaiR(i) = listDaiR(j) : listDaiR(j) = tmpR
                                Dim tmpC = listDaiC(i) : listDaiC(i) = listDaiC(j) : listDaiC(j) = tmpC
                                Dim tmpL = listDaiLoai(i) : listDaiLoai(i) = listDaiLoai(j) : listDaiLoai(j) = tmpL
                            End If
                        Next
                    Next

                    ' The stirrup list starts 900 units below the picked point, with rows 80
                    ' apart.
                    Dim ySoLieu As Decimal = y_toa_do - 900
                    Call Add_Text_L_SMText2_32(x_toa_do, ySoLieu, "TỔNG HỢP THÉP ĐAI:", 25, LA_TEXT)

                    ySoLieu = ySoLieu - 80
                    For i As Integer = 0 To listDaiD.Count - 1
                        ' CInt rounds the summed count to a whole number before it is shown.
                        Dim str_dai As String = "- Thép đai %%c" & listDaiD(i).ToString.Trim & "  " &
                                                listDaiR(i).ToString.Trim & " x " &
                                                listDaiC(i).ToString.Trim & ": " &
                                                CInt(listDaiLoai(i)).ToString.Trim & " cái"
                        Call Add_Text_L_SMText2_32(x_toa_do, ySoLieu, str_dai, 25, LA_TEXT)
                        ySoLieu = ySoLieu - 80
                    Next
                End If
                ' ==========================================================

                If soBlockTrung > 0 Then
                    ' The box reports how many blocks were left out as duplicates; it appears only
                    ' when at least one was.
                    Dim Tin_Nhan As String
                    Tin_Nhan = "Có " & soBlockTrung & " Block thống kê bị trùng và đã được loại ra khỏi kết quả!"
                    MsgBox(Tin_Nhan, vbInformation, "Thông báo:")
                End If

                ed.WriteMessage("Thank you for using!")
                Trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Lỗi THT_SXCAD: " & ex.Message, vbCritical, "Lỗi:")
        End Try
    End Sub
    ''' <summary>
    ''' Prompts on a new line for a point. The point is returned even when the pick fails, so
    ''' callers must check SYS_GET_OUT, which is cleared on entry and set only on Cancel.
    ''' </summary>
    Public Function Get_Points(tPromt As String) As Point3d
        SYS_GET_OUT = False
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim ptRes As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim ptOpts As Autodesk.AutoCAD.EditorInput.PromptPointOptions = New PromptPointOptions("")
        ptOpts.Message = vbLf & tPromt
        ptRes = acDoc.Editor.GetPoint(ptOpts)
        Get_Points = ptRes.Value
        If ptRes.Status = PromptStatus.Cancel Then SYS_GET_OUT = True : Exit Function
    End Function
End Class
