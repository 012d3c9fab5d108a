' Two AutoCAD commands work on rebar schedule blocks, whose block names start with "TH." followed
' by a shape number. EDD_SXCAD edits one such block through frm_edit_tk, or applies shared values
' from frm_thongke to several blocks. In both cases it recomputes each block's cut length, total
' count, total length and weight attributes from per-shape formulas. Edited values come back
' through shared SYS_ variables, which are read after the modal dialog closes; an empty
' SYS_Dialog_Reponse means cancel. THT_SXCAD totals the TL attribute per DK value over a
' selection, leaves out stacked duplicates and draws a summary table at a point picked through
' Get_Points. Both commands run under On Error Resume Next and commit their transaction on every
' exit path.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports AliasCAD2004.excel_advance
Imports ClassLibrary1.molSYS_TYPE
Imports ClassLibrary1.molSYS_VAR
Imports ClassLibrary1.molFunc

''' <summary>
''' Has no fields of its own, so all state passes through the shared SYS_ variables and the
''' attributes of the blocks.
''' </summary>
Public Class clsThongKe


    ''' <summary>
    ''' With one block selected, it reads that block's attributes into locals and shows frm_edit_tk
    ''' with only that shape's boxes filled. It then rebuilds the length from the SYS_ values left
    ''' behind and writes every recognised attribute back. With several blocks selected, it shows
    ''' frm_thongke once, applies any nonzero diameter, per-member count or member count to each TH.
    ''' block, recomputes that block from its own dimensions and renumbers marks from top to bottom.
    ''' </summary>
    <CommandMethod("EDD_SXCAD", CommandFlags.UsePickSet)> _
    Public Sub Hieu_Chinh_Thong_Ke()
        ' Resume Next passes over any failing statement and carries on, so execution still ends at
        ' Thoat, where the transaction is committed.
        On Error Resume Next
        ' These locals hold one block's attributes; a tag missing from the block leaves its value
        ' at 0.
        Dim DK, SL1, SLA, L1, L2, L3, L4, L5, L6, L7, M, R, D, H, A, A1, A2 As Decimal
        ' L is an Integer, so every value assigned to it is rounded to a whole number and 3.14 × D
        ' results lose their fraction.
        Dim L As Integer
        ' Loads the stored settings, or the default, before any block is read.
        Call Load_Config()

        ' The database and the editor both come from the active document, so the command works on
        ' the drawing in focus.
        Dim curDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim curDwg As Database = curDoc.Database

        ' One transaction covers reading and writing all attributes; it is committed at Thoat
        ' whether the command finished or left early.
        Dim tr As Transaction = curDwg.TransactionManager.StartTransaction()
        Using (tr)
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim SS As ObjectIdCollection = Get_Selection()
            ' The selection count picks the mode: none exits, exactly one opens the full edit
            ' form, and two or more go to the bulk edit.
            If SS.Count <= 0 Then GoTo Thoat
            If SS.Count = 1 Then
                Dim id As ObjectId = SS(0)
                Dim blkRef As BlockReference = tr.GetObject(id, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)

                Dim BlkName As String = btr.Name
                ' The shape number is the text after the first three characters, read with Val:
                ' "TH.12" gives 12, and a name with no digits there gives 0. It is set before the
                ' prefix check, so SYS_TkID changes even when the block is then rejected.
                SYS_TkID = Val(Microsoft.VisualBasic.Right(BlkName, Len(BlkName) - 3))
                ' Only blocks whose name starts with "TH." count as schedule blocks; any other
                ' block ends the command after the message.
                If Microsoft.VisualBasic.Left(BlkName, 3) <> "TH." Then
                    MsgBox("Block bạn chọn không hợp lệ!", Microsoft.VisualBasic.MsgBoxStyle.Critical, "Lỗi:")
                    GoTo Thoat
                End If

                '------------------------------------------------------------
                '--- Nếu đã có Block tại thực đơn: Chỉnh sửa Block thống kê
                '------------------------------------------------------------

                Dim oAttCollection As AttributeCollection = blkRef.AttributeCollection
                ' SH keeps the old mark so it can be restored if the dialog returns an empty mark.
                Dim SH As String = ""
                Dim Tag As String
                Dim DT As String
                ' Attributes are matched by exact tag text; unlisted tags are ignored, and a
                ' repeated tag leaves the last value read.
                For Each idAtt As ObjectId In oAttCollection
                    Dim Att As AttributeReference = CType(tr.GetObject(idAtt, OpenMode.ForRead),  _
                    AttributeReference)
                    Tag = Att.Tag
                    DT = Att.TextString

                    ' Shape 67 keeps its length in BUOC and its per-member count in SV, so they
                    ' are mapped onto L1 and SL1 here and the later steps treat all shapes alike.
                    Select Case SYS_TkID
                        Case 67
                            If Tag = "BUOC" Then L1 = Val(DT)
                            If Tag = "SV" Then SL1 = Val(DT)
                        Case Else
                            If Tag = "L1" Then L1 = Val(DT)
                            If Tag = "SL1" Then SL1 = Val(DT)
                    End Select

                    ' SH stays as text; every other value goes through Val, so text that does not
                    ' start with a number reads as 0.
                    If Tag = "SH" Then SH = DT
                    If Tag = "DK" Then DK = Val(DT)
                    If Tag = "L2" Then L2 = Val(DT)
                    If Tag = "L3" Then L3 = Val(DT)
                    If Tag = "L4" Then L4 = Val(DT)
                    If Tag = "L5" Then L5 = Val(DT)
                    If Tag = "L6" Then L6 = Val(DT)
                    If Tag = "L7" Then L7 = Val(DT)
                    If Tag = "M" Then M = Val(DT)
                    If Tag = "R" Then R = Val(DT)
                    If Tag = "D" Then D = Val(DT)
                    If Tag = "H" Then H = Val(DT)
                    If Tag = "A" Then A = Val(DT)
                    If Tag = "A1" Then A1 = Val(DT)
                    If Tag = "A2" Then A2 = Val(DT)
                    If Tag = "SLA" Then SLA = Val(DT)
                    ' DAI is the stored cut length; only shape 1 shows it, through the L2 box.
                    If Tag = "DAI" Then L = Val(DT)
                Next
                ' The member count is the total divided by the per-member count: SLA 24 with SL1 4
                ' gives 6. It is put in SYS_SLCK before the dialog opens, and SLA is rebuilt from
                ' SYS_SLCK afterwards.
                SYS_SLCK = SLA / SL1

                ' The form boxes are filled with the current values, and the shape decides which
                ' boxes get them.
                Dim fr As New frm_edit_tk
                fr.txtSH.Text = SH
                fr.txtDK.Text = DK
                fr.txtSL1.Text = SL1
                ' The count box shows only the whole part: 25 over 4 shows 6.
                fr.txtSLCK.Text = Int(SLA / SL1)
                ' In every case the flags set true in Control_Enable line up with the boxes that
                ' case fills, in the order L1 to L7, M, R, D, H. Adding or changing a shape means
                ' keeping the flags and the filled boxes in step.
                Select Case SYS_TkID
                    Case 1
                        Control_Enable(fr, False, True, False, False, False, False, False, False, False, False, False, False, False, False)
                        ' Shape 1 puts its total length DAI in the L2 box, and the length formula
                        ' below reads it back from SYS_L2.
                        fr.txtL2.Text = L
                    Case 2
                        Control_Enable(fr, False, True, False, False, False, False, False, False, False, False, False, False, False, False)
                        fr.txtL2.Text = L2 'L2
                    Case 3, 4, 5
                        Control_Enable(fr, False, True, False, False, False, False, False, True, False, False, False, False, False, False)
                        fr.txtL2.Text = L2 'L2
                        fr.txtM.Text = M 'M
                    Case 6, 18, 42, 59, 60, 61
                        Control_Enable(fr, True, True, False, False, False, False, False, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                    Case 7, 8, 13, 14, 19, 20
                        Control_Enable(fr, True, True, False, False, False, False, False, True, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtM.Text = M 'M
                    Case 9, 10, 15, 17, 21, 28, 38, 39, 40, 43, 47, 48, 53, 55, 62, 63, 64
                        Control_Enable(fr, True, True, True, False, False, False, False, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                    Case 11, 12, 23, 27, 31, 35, 49, 54, 56, 57, 58
                        Control_Enable(fr, True, True, True, False, False, False, False, True, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtM.Text = M 'M
                    Case 16
                        Control_Enable(fr, False, False, False, False, False, False, False, True, False, True, False, False, False, False)
                        fr.txtD.Text = D 'D
                        fr.txtM.Text = M 'M
                    Case 22
                        Control_Enable(fr, True, True, True, True, True, False, False, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtL4.Text = L4 'L4
                        fr.txtL5.Text = L5 'L5
                    Case 24, 25, 34, 37, 50, 65
                        Control_Enable(fr, True, True, True, True, False, False, False, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtL4.Text = L4 'L4
                    Case 26, 32, 44, 51, 52, 66
                        Control_Enable(fr, True, True, True, True, False, False, False, True, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtL4.Text = L4 'L4
                        fr.txtM.Text = M 'M
                    Case 29
                        Control_Enable(fr, True, False, False, False, False, False, False, True, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtM.Text = M 'M
                    Case 33
                        Control_Enable(fr, True, True, False, False, False, False, False, True, True, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtM.Text = M 'M
                        fr.txtR.Text = R 'R
                    Case 41
                        Control_Enable(fr, True, True, False, False, False, False, False, False, True, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtR.Text = R 'R

                    Case 45
                        Control_Enable(fr, True, True, True, True, True, True, False, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtL4.Text = L4 'L4
                        fr.txtL5.Text = L5 'L5
                        fr.txtL6.Text = L6 'L6
                    Case 46
                        Control_Enable(fr, True, True, True, True, True, True, True, False, False, False, False, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtL3.Text = L3 'L3 
                        fr.txtL4.Text = L4 'L4
                        fr.txtL5.Text = L5 'L5
                        fr.txtL6.Text = L6 'L6
                        fr.txtL7.Text = L7 'L7
                    Case 30
                        Control_Enable(fr, True, False, False, False, False, False, False, True, False, False, True, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtM.Text = M 'M
                        fr.txtH.Text = H 'H
                    Case 36
                        Control_Enable(fr, True, True, False, False, False, False, False, True, False, False, True, False, False, False)
                        fr.txtL1.Text = L1 'L1
                        fr.txtL2.Text = L2 'L2
                        fr.txtM.Text = M 'M
                        fr.txtH.Text = H 'H
                    Case 67
                        Control_Enable(fr, True, False, False, False, False, False, False, False, False, True, False, False, False, False)
                        fr.txtSL1.Text = SL1 'SL1
                        fr.txtL1.Text = L1 'L1
                        fr.txtD.Text = D 'D
                        ' Shape 67 stores SL1 as 1, so SLA is the member count.
                        fr.txtSLCK.Text = SLA 'SLCK
                End Select
                ' The modal dialog blocks until it is closed; its results are read afterwards only
                ' through the SYS_ variables.
                Application.ShowModalDialog(fr)

                ' An empty SYS_Dialog_Reponse counts as a cancel: nothing is written, and the
                ' transaction still commits with no changes.
                If SYS_Dialog_Reponse = "" Then GoTo Thoat
                ' This computes the cut length per shape from the edited values. For shape 8 with
                ' L1 300, L2 500 and M 100 it is 300 + 500 + 2 × 100 = 1000. These groups differ
                ' from the display groups above, since 42 and 15 have their own formulas. The bulk
                ' branch repeats the same formulas, so any change must be made in both places.
                Select Case SYS_TkID
                    Case 1, 2
                        L = SYS_L2
                    Case 3, 4, 5
                        L = SYS_L2 + 2 * SYS_M
                    Case 6, 18, 59, 60, 61
                        L = SYS_L1 + SYS_L2
                    Case 42
                        L = 2 * SYS_L1 + SYS_L2
                    Case 7, 19
                        L = SYS_L1 + SYS_L2 + SYS_M
                    Case 8, 20
                        L = SYS_L1 + SYS_L2 + 2 * SYS_M
                    Case 13
                        L = SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                    Case 14
                        L = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                    Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64
                        L = SYS_L1 + SYS_L2 + SYS_L3
                    Case 15, 28, 38, 43
                        L = 2 * SYS_L1 + 2 * SYS_L2 + SYS_L3
                    Case 11, 49, 54, 56, 57
                        L = SYS_L1 + SYS_L2 + SYS_L3 + SYS_M
                    Case 12, 23, 27, 31, 58
                        L = SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_M
                    Case 35
                        L = 2 * SYS_L1 + 2 * SYS_L2 + SYS_L3 + 2 * SYS_M
                    Case 16
                        ' Shapes 16, 33 and 41 use 3.14 times D or R, and the result is rounded to
                        ' a whole number when stored in L.
                        L = 3.14 * SYS_D + 2 * SYS_M
                    Case 22
                        L = SYS_L1 + SYS_L2 + 2 * SYS_L3 + SYS_L4 + SYS_L5
                    Case 24, 25, 37, 50, 65
                        L = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4
                    Case 34
                        L = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_L3 + SYS_L4
                    Case 26, 32, 52
                        L = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + 2 * SYS_M
                    Case 44, 51, 66
                        L = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + SYS_M
                    Case 29
                        L = 2 * SYS_L1 + 2 * SYS_M
                    Case 33
                        L = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M + 3.14 * SYS_R
                    Case 41
                        L = 2 * SYS_L1 + 2 * SYS_L2 + 3.14 * SYS_R
                    Case 45
                        L = SYS_L1 + SYS_L2 + 2 * SYS_L3 + 2 * SYS_L4 + SYS_L5 + SYS_L6
                    Case 46
                        L = SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_L4 + 2 * SYS_L5 + SYS_L6 + SYS_L7
                    Case 30
                        L = 4 * SYS_L1 + 2 * SYS_M
                    Case 36
                        L = SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                    Case 67
                        ' Shape 67 takes the square root of D squared times the constant plus L1
                        ' squared, then multiplies it by SYS_SL1, which holds the SV value for
                        ' this shape.
                        L = ((SYS_D ^ 2) * 9.869604401089358 + SYS_L1 ^ 2) ^ 0.5 * SYS_SL1
                End Select

                ' Hieu_Chinh_Chieu_Daitk gets the computed length and the diameter, and its result
                ' replaces L, rounded again because L is an Integer.
                L = Hieu_Chinh_Chieu_Daitk(L, SYS_DK)

                ' The total count is the per-member count times the member count. Shape 67 stores
                ' 1 as SL1, so its total is the member count alone.
                SLA = SYS_SL1 * SYS_SLCK
                If SYS_TkID = 67 Then
                    SLA = 1 * SYS_SLCK
                End If

                ' Total length is L times SLA divided by 1000: L 1000 with SLA 20 gives 20.
                Dim Dai As Decimal = L * SLA / 1000
                ' Weight scales with the square of the diameter and with total length: DK 10 and
                ' Dai 20 give 100 × 0.006165376 × 20 ≈ 12.33.
                Dim TL As Decimal = SYS_DK ^ 2 * 0.006165376 * Dai

                ' An empty mark from the dialog keeps the mark read from the block.
                If SYS_SH = "" Then SYS_SH = SH
                ' This second pass opens each attribute for write and overwrites every recognised
                ' tag from the SYS_ values, including dimensions whose boxes the shape's form left
                ' disabled.
                For Each idAtt As ObjectId In oAttCollection
                    Dim Att As AttributeReference = CType(tr.GetObject(idAtt, OpenMode.ForWrite),  _
                    AttributeReference)
                    Dim TagA As String = Att.Tag

                    Select Case SYS_TkID
                        Case 67
                            ' Shape 67 writes its edited values back to BUOC and SV and forces SL1
                            ' to 1, so SLA / SL1 still equals the member count the next time the
                            ' block is read.
                            If TagA = "SL1" Then Att.TextString = 1
                            If TagA = "BUOC" Then Att.TextString = SYS_L1
                            If TagA = "SV" Then Att.TextString = SYS_SL1
                        Case Else
                            If TagA = "SL1" Then Att.TextString = SYS_SL1
                            If TagA = "L1" Then Att.TextString = SYS_L1
                    End Select
                    If TagA = "SH" Then Att.TextString = SYS_SH
                    If TagA = "DK" Then Att.TextString = SYS_DK
                    If TagA = "L2" Then Att.TextString = SYS_L2
                    If TagA = "L3" Then Att.TextString = SYS_L3
                    If TagA = "L4" Then Att.TextString = SYS_L4
                    If TagA = "L5" Then Att.TextString = SYS_L5
                    If TagA = "L6" Then Att.TextString = SYS_L6
                    If TagA = "L7" Then Att.TextString = SYS_L7
                    If TagA = "M" Then Att.TextString = SYS_M
                    If TagA = "R" Then Att.TextString = SYS_R
                    If TagA = "D" Then Att.TextString = SYS_D
                    If TagA = "H" Then Att.TextString = SYS_H
                    If TagA = "A" Then Att.TextString = SYS_A
                    If TagA = "A1" Then Att.TextString = SYS_A1
                    If TagA = "A2" Then Att.TextString = SYS_A2
                    ' DAI, SLA, DT and TL are the derived values; DT and TL are rounded to two
                    ' decimals.
                    If TagA = "DAI" Then Att.TextString = L
                    If TagA = "SLA" Then Att.TextString = SLA
                    If TagA = "DT" Then Att.TextString = Math.Round(Dai, 2)
                    If TagA = "TL" Then Att.TextString = Math.Round(TL, 2)
                Next
            Else
                ' In the bulk edit, one dialog supplies the shared values for all selected blocks.
                Dim fr1 As New frm_thongke
                Application.ShowModalDialog(fr1)
                ' The same cancel rule applies as in the single-block edit.
                If SYS_Dialog_Reponse = "" Then GoTo Thoat
                ' If the dialog returns no mark, no diameter and no counts, there is nothing to
                ' apply and the command ends.
                If SYS_SH = "" And SYS_DK = 0 And SYS_SL1 = 0 And SYS_SLCK = 0 Then GoTo Thoat


                '------------------------------------------------------
                '------------ Sắp xếp lại thứ tự số hiệu ---------------
                '------------------------------------------------------

                Dim Y(1000) As Decimal
                ' Index 0 of Y is unused. Positions go in from 1 to kt, one for each selected
                ' object, including objects that are not TH. blocks.
                Dim kt As Integer = 0
                For Each Id_K As ObjectId In SS
                    Dim blk_k As BlockReference = tr.GetObject(Id_K, OpenMode.ForRead)
                    kt = kt + 1
                    ' Only the Y coordinate is stored, so blocks are ranked by height whatever
                    ' their X.
                    Y(kt) = blk_k.Position.Y
                Next


                ' An exchange sort puts Y in descending order, so Y(1) is the highest insertion
                ' point: 50, 10, 30 becomes 50, 30, 10. The SH renumbering below uses the rank in
                ' this order.
                Dim Ct_K2 As Integer = kt - 1
                Dim k2 As Integer
                For k2 = 1 To Ct_K2
                    Dim K_2 As Integer
                    For K_2 = k2 + 1 To kt
                        If Y(k2) < Y(K_2) Then
                            Dim k3 As Decimal = Y(k2)
                            Y(k2) = Y(K_2)
                            Y(K_2) = k3
                        End If
                    Next
                Next

                ' Each selected block is recalculated from its own attributes; blocks not named
                ' TH. jump to Chim1 and are left untouched.
                For Each Id1 As ObjectId In SS
                    Dim blkRef As BlockReference = tr.GetObject(Id1, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
                    Dim BlkName As String = btr.Name
                    SYS_TkID = Val(Microsoft.VisualBasic.Right(BlkName, Len(BlkName) - 3))
                    If Microsoft.VisualBasic.Left(BlkName, 3) <> "TH." Then GoTo Chim1

                    Dim oAttCollection As AttributeCollection = blkRef.AttributeCollection
                    Dim Tag1 As String
                    Dim DT1 As String

                    ' These locals are Integers, so each Val result is rounded to a whole number
                    ' when stored.
                    Dim L_1 As Integer
                    Dim L_2 As Integer
                    Dim L_3 As Integer
                    Dim L_4 As Integer
                    Dim L_5 As Integer
                    Dim L_6 As Integer
                    Dim L_7 As Integer
                    Dim M_1 As Integer
                    Dim R_1 As Integer
                    Dim D_1 As Integer
                    Dim H_1 As Integer
                    Dim A_1 As Integer
                    Dim A1_1 As Integer
                    Dim A2_1 As Integer
                    Dim BUOC_1 As Integer
                    Dim SV_1 As Integer
                    Dim DK_1 As Integer
                    Dim SL1_1 As Integer
                    Dim SLA_1 As Integer
                    Dim L_11 As Integer


                    ' Unlike the single-block read, BUOC and SV keep their own variables and feed
                    ' the shape 67 formula directly.
                    For Each idAtt1 As ObjectId In oAttCollection
                        Dim Att1 As AttributeReference = CType(tr.GetObject(idAtt1, OpenMode.ForRead),  _
                 AttributeReference)
                        Tag1 = Att1.Tag
                        DT1 = Att1.TextString
                        If Tag1 = "DK" Then DK_1 = Val(DT1)
                        If Tag1 = "SL1" Then SL1_1 = Val(DT1)
                        If Tag1 = "SLA" Then SLA_1 = Val(DT1)
                        If Tag1 = "L1" Then L_1 = Val(DT1)
                        If Tag1 = "L2" Then L_2 = Val(DT1)
                        If Tag1 = "L3" Then L_3 = Val(DT1)
                        If Tag1 = "L4" Then L_4 = Val(DT1)
                        If Tag1 = "L5" Then L_5 = Val(DT1)
                        If Tag1 = "L6" Then L_6 = Val(DT1)
                        If Tag1 = "L7" Then L_7 = Val(DT1)
                        If Tag1 = "M" Then M_1 = Val(DT1)
                        If Tag1 = "R" Then R_1 = Val(DT1)
                        If Tag1 = "D" Then D_1 = Val(DT1)
                        If Tag1 = "H" Then H_1 = Val(DT1)
                        If Tag1 = "A" Then A_1 = Val(DT1)
                        If Tag1 = "A1" Then A1_1 = Val(DT1)
                        If Tag1 = "A2" Then A2_1 = Val(DT1)
                        If Tag1 = "BUOC" Then BUOC_1 = Val(DT1)
                        If Tag1 = "SV" Then SV_1 = Val(DT1)
                    Next

                    ' These are the same formulas as in the single-block branch, plus shape 0: a
                    ' block named "TH." with no number takes L2 as its length.
                    Select Case SYS_TkID
                        Case 0, 1, 2
                            L_11 = L_2
                        Case 3, 4, 5
                            L_11 = L_2 + 2 * M_1
                        Case 6, 18, 59, 60, 61
                            L_11 = L_1 + L_2
                        Case 42
                            L_11 = 2 * L_1 + L_2
                        Case 7, 19
                            L_11 = L_1 + L_2 + M_1
                        Case 8, 20
                            L_11 = L_1 + L_2 + 2 * M_1
                        Case 13
                            L_11 = L_1 + 2 * L_2 + 2 * M_1
                        Case 14
                            L_11 = 2 * L_1 + 2 * L_2 + 2 * M_1
                        Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64
                            L_11 = L_1 + L_2 + L_3
                        Case 15, 28, 38, 43
                            L_11 = 2 * L_1 + 2 * L_2 + L_3
                        Case 11, 49, 54, 56, 57
                            L_11 = L_1 + L_2 + L_3 + M_1
                        Case 12, 23, 27, 31, 58
                            L_11 = L_1 + L_2 + L_3 + 2 * M_1
                        Case 35
                            L_11 = 2 * L_1 + 2 * L_2 + L_3 + 2 * M_1
                        Case 16
                            L_11 = 3.14 * D_1 + 2 * M_1
                        Case 22
                            L_11 = L_1 + L_2 + 2 * L_3 + L_4 + L_5
                        Case 24, 25, 37, 50, 65
                            L_11 = L_1 + L_2 + L_3 + L_4
                        Case 34
                            L_11 = 2 * L_1 + 2 * L_2 + 2 * L_3 + L_4
                        Case 26, 32, 52
                            L_11 = L_1 + L_2 + L_3 + L_4 + 2 * M_1
                        Case 44, 51, 66
                            L_11 = L_1 + L_2 + L_3 + L_4 + M_1
                        Case 29
                            L_11 = 2 * L_1 + 2 * M_1
                        Case 33
                            L_11 = 2 * L_1 + 2 * L_2 + 2 * M_1 + 3.14 * R_1
                        Case 41
                            L_11 = 2 * L_1 + 2 * L_2 + 3.14 * R_1
                        Case 45
                            L_11 = L_1 + L_2 + 2 * L_3 + 2 * L_4 + L_5 + L_6
                        Case 46
                            L_11 = L_1 + L_2 + L_3 + 2 * L_4 + 2 * L_5 + L_6 + L_7
                        Case 30
                            L_11 = 4 * L_1 + 2 * M_1
                        Case 36
                            L_11 = L_1 + 2 * L_2 + 2 * M_1
                        Case 67
                            L_11 = ((D_1 ^ 2) * 9.869604401089358 + BUOC_1 ^ 2) ^ 0.5 * SV_1

                    End Select

                    ' This is the block's current member count, whole part only, taken before any
                    ' override: SLA 30 with SL1 4 gives 7.
                    Dim SL2_1 As Integer = Int(SLA_1 / SL1_1)

                    ' A dialog value replaces the block's own only when it is greater than zero,
                    ' so a field left at 0 keeps each block's value. A dialog diameter of 12 sets
                    ' every block's DK to 12, while their counts stay as read.
                    If SYS_DK > 0 Then DK_1 = SYS_DK
                    If SYS_SL1 > 0 Then SL1_1 = SYS_SL1
                    If SYS_SLCK > 0 Then SL2_1 = SYS_SLCK

                    ' The length is adjusted with the possibly overridden diameter, so a new DK
                    ' changes DAI as well.
                    L_11 = Hieu_Chinh_Chieu_Daitk(L_11, DK_1)

                    ' The total count is rebuilt from the final per-member and member counts: SL1
                    ' 4 and a member count of 7 give 28.
                    SLA_1 = SL1_1 * SL2_1

                    Dim Dai_1 As Decimal = L_11 * SLA_1 / 1000
                    Dim TL_1 As Decimal = DK_1 ^ 2 * 0.006165376 * Dai_1

                    ' Only SH, DK, DAI, SL1, SLA, DT and TL are written here; the dimension tags
                    ' stay as they were.
                    For Each idAtt1 As ObjectId In oAttCollection
                        Dim Att1 As AttributeReference = CType(tr.GetObject(idAtt1, OpenMode.ForWrite),  _
                        AttributeReference)
                        Dim Tag5 As String = Att1.Tag
                        ' Marks are renumbered from SYS_SH down the drawing. The block whose
                        ' whole-number Y matches the c1-th highest Y gets SYS_SH + c1 - 1, so a
                        ' start of 5 over three rows gives 5, 6, 7. Blocks sharing a whole-number
                        ' Y take the next unused matching rank in turn.
                        If Tag5 = "SH" Then
                            ' An empty start mark leaves every SH as it was.
                            If SYS_SH <> "" Then
                                For c1 = 1 To kt
                                    If Int(blkRef.Position.Y) = Int(Y(c1)) Then
                                        Att1.TextString = Val(SYS_SH) + c1 - 1
                                        Y(c1) = Decimal.MinValue
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        If Tag5 = "DK" Then Att1.TextString = DK_1
                        If Tag5 = "DAI" Then Att1.TextString = L_11
                        If Tag5 = "SL1" Then Att1.TextString = SL1_1
                        If Tag5 = "SLA" Then Att1.TextString = SLA_1
                        If Tag5 = "DT" Then Att1.TextString = Math.Round(Dai_1, 2)
                        If Tag5 = "TL" Then Att1.TextString = Math.Round(TL_1, 2)
                    Next
' Blocks whose name lacks the TH. prefix jump here and are skipped.
Chim1:
                Next

            End If
' This is the common exit for every path, including cancel and an empty selection; the commit here
' keeps any attributes already changed.
Thoat:
            ed.WriteMessage("Thanks for using!")
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Reads the settings record from tkt.arx in the application folder into SYS_Config. Only a
    ''' file that exists and reads cleanly skips the default. A missing file falls through to
    ''' Macdinh, and so does one that fails to read, which is also deleted.
    ''' </summary>
    Sub Load_Config()
        Dim App_Path As String
        App_Path = Return_App_Path()
        Dim FN As String = App_Path & "tkt.arx"
        ' The file number is taken before the existence check but is used only if the file exists.
        Dim fileNum As Integer = FreeFile()
        If (File.Exists(FN) = True) Then
            Try
                ' The file is opened for random access with the record length of SYS_Config, so
                ' FileGet reads one record of that size.
                FileOpen(fileNum, FN, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Config))
                FileGet(fileNum, SYS_Config)
                FileClose(fileNum)
            Catch
                ' On any read failure the file is closed and deleted, so the next run starts from
                ' the default.
                FileClose(fileNum)
                File.Delete(FN)
                GoTo Macdinh
            End Try
            ' A successful read returns here and skips the default below.
            Exit Sub
        End If
Macdinh:
        ' This default applies when no settings were read, and it sets only this one field of
        ' SYS_Configtk, to 30.
        SYS_Configtk.A_Chieu_dai_noi_chongtk = 30

    End Sub

    ''' <summary>
    ''' Builds a steel summary from the selected schedule blocks. It totals the TL attribute per DK
    ''' value, skips blocks stacked on one already counted, sorts the diameters in ascending order
    ''' and draws a table with group totals below it at a picked point.
    ''' </summary>
    <CommandMethod("THT_SXCAD")> _
    Public Sub TongHopThep()
        ' As in the edit command, a failing step is passed over and the transaction still commits
        ' at the end.
        On Error Resume Next
        Dim curDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim curDwg As Database = curDoc.Database

        ' Despite its name, Dai holds the distinct diameters, and TL holds their summed weights.
        ' The two are paired by index from 1 to So_Loai_Thep, with index 0 unused, which leaves
        ' room for 12 diameters.
        Dim Dai(12) As Decimal
        Dim TL(12) As Decimal
        Dim So_Loai_Thep As Decimal = 0
        ' SYS_GET_OUT is cleared first so that only Khoi_Tao_Moi_Truong_Do_Hoa can set it; if it
        ' does, the command ends before any selection.
        SYS_GET_OUT = False
        Call Khoi_Tao_Moi_Truong_Do_Hoa()
        If SYS_GET_OUT = True Then Exit Sub
        Using Tr As Transaction = curDwg.TransactionManager.StartTransaction()
            Dim Ed1 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim Filter() As TypedValue = New TypedValue(0) {}
            ' The filter limits the selection to block references, which are INSERT entities.
            Filter(0) = New TypedValue(DxfCode.Start, "INSERT")
            Dim SF As New SelectionFilter(Filter)
            Dim PSR As PromptSelectionResult = Ed1.GetSelection(SF)

            ' Kiểm tra nếu thông tin trả về hợp lệ
            Dim TableDataPoint As New ArrayList
            ' Any status other than OK, such as a cancel, skips all the work but still reaches the
            ' message and the commit.
            If PSR.Status = PromptStatus.OK Then
                Dim SS1 As SelectionSet = PSR.Value
                Dim IDs1() As ObjectId = SS1.GetObjectIds()
                Dim CT_Loi As Decimal = 0

                For Each Id1 As ObjectId In IDs1
                    Dim blkRef1 As BlockReference = Tr.GetObject(Id1, OpenMode.ForRead)
                    Dim btr1 As BlockTableRecord = Tr.GetObject(blkRef1.BlockTableRecord, OpenMode.ForRead)
                    Dim BlkName1 As String = btr1.Name
                    ' Blocks not named TH. jump to Thoat at the end of the loop body, so they are
                    ' skipped and the loop goes on.
                    If Microsoft.VisualBasic.Left(BlkName1, 3) <> "TH." Then GoTo Thoat

                    Dim oAttCollection1 As AttributeCollection = blkRef1.AttributeCollection
                    Dim Tag6 As String
                    Dim DT6 As String, DK_6 As Decimal = 0, TL_6 As Decimal = 0
                    Dim h_text As Decimal
                    For Each idAtt6 As ObjectId In oAttCollection1
                        Dim Att6 As AttributeReference = CType(Tr.GetObject(idAtt6, OpenMode.ForRead),  _
                   AttributeReference)
                        Tag6 = Att6.Tag
                        DT6 = Att6.TextString
                        ' h_text ends up as the height of the last attribute visited, and it sets
                        ' the duplicate tolerance below.
                        h_text = (Att6.Height)
                        If Tag6 = "DK" Then DK_6 = Val(DT6)
                        If Tag6 = "TL" Then TL_6 = Val(DT6)
                    Next

                    Dim Pmin As Point3d = blkRef1.Position

                    'Xác định có trùng Block
                    For i2 = 1 To TableDataPoint.Count
                        Dim Pcheck As Point3d = TableDataPoint(i2 - 1)
                        ' A block is a duplicate when its insertion point lies within 0.2 × text
                        ' height of an already counted block in both X and Y. With height 25 the
                        ' tolerance is 5, so points 3 apart in X and 2 apart in Y match. The first
                        ' block at a spot is kept; later ones are counted in CT_Loi and left out.
                        If Math.Abs(Pmin.X - Pcheck.X) < 0.2 * h_text And Math.Abs(Pmin.Y - Pcheck.Y) < 0.2 * h_text Then
                            CT_Loi += 1
                            GoTo Thoat
                        End If
                    Next

                    ' Only accepted blocks are recorded, so later blocks are checked against them
                    ' alone.
                    TableDataPoint.Add(Pmin)

                    'get_data_ketqua_thep
                    Dim mang_dai As Boolean = False
                    ' A linear search runs over the diameters found so far: a match adds the
                    ' weight, and no match opens a new slot.
                    For i33 = 1 To So_Loai_Thep
                        If DK_6 = Dai(i33) Then
                            TL(i33) = TL(i33) + TL_6
                            mang_dai = True
                            Exit For
                        End If
                    Next

                    If mang_dai = False Then
                        So_Loai_Thep = So_Loai_Thep + 1
                        Dai(So_Loai_Thep) = DK_6
                        TL(So_Loai_Thep) = TL_6
                    End If
Thoat:
                Next

                'Sắp xếp lại
                Dim CT_Sx_Dai As Decimal = So_Loai_Thep - 1
                ' An exchange sort puts the diameters in ascending order, swapping TL along with
                ' Dai to keep each pair together: 16, 8, 12 becomes 8, 12, 16.
                For ct = 1 To CT_Sx_Dai
                    For ct1 = ct + 1 To So_Loai_Thep
                        If Dai(ct) > Dai(ct1) Then
                            Dim D1 As Decimal = Dai(ct)
                            Dim T1 As Decimal = TL(ct)
                            Dai(ct) = Dai(ct1)
                            TL(ct) = TL(ct1)
                            Dai(ct1) = D1
                            TL(ct1) = T1
                        End If
                    Next
                Next

                SYS_GET_OUT = False
                ' Cancelling the point leaves the table undrawn and jumps to Ket_Thuc, which still
                ' commits.
                Dim POri As Point3d = Get_Points("Chọn điểm chèn kết quả: ")
                If SYS_GET_OUT = True Then GoTo Ket_Thuc
                Dim XT As Decimal = POri.X
                Dim YT As Decimal = POri.Y

                Dim Tong_Ded_10 As String = ""
                Dim Tong_Ded_18 As String = ""
                Dim Tong_Tren_18 As String = ""

                'Vẽ Khung + Đường kính
                For ct1 As Decimal = 1 To So_Loai_Thep
                    'Vẽ khung bảng
                    Addline1(-50, 50, -50, -350, "LA.KHAC", XT, YT)
                    ' The label column spans X −50 to 420, with row lines every 100 units from 50
                    ' down to −350, all offset from the picked point.
                    Addline1(420, 50, 420, -350, "LA.KHAC", XT, YT)

                    Addline1(-50, 50, 420, 50, "LA.KHAC", XT, YT)
                    Addline1(-50, -50, 420, -50, "LA.KHAC", XT, YT)
                    Addline1(-50, -150, 420, -150, "LA.KHAC", XT, YT)
                    Addline1(-50, -250, 420, -250, "LA.KHAC", XT, YT)
                    Addline1(-50, -350, 420, -350, "LA.KHAC", XT, YT)

                    ' Each diameter adds a 200-wide column to the right of the labels: column 2
                    ' runs from X 620 to 820.
                    Addline1(420 + 200 * ct1, 50, 420 + 200 * ct1, -350, "LA.KHAC", XT, YT)
                    Addline1(420 + 200 * (ct1 - 1), 50, 420 + 200 * ct1, 50, "LA.KHAC", XT, YT)
                    Addline1(420 + 200 * (ct1 - 1), -50, 420 + 200 * ct1, -50, "LA.KHAC", XT, YT)
                    Addline1(420 + 200 * (ct1 - 1), -150, 420 + 200 * ct1, -150, "LA.KHAC", XT, YT)
                    Addline1(420 + 200 * (ct1 - 1), -250, 420 + 200 * ct1, -250, "LA.KHAC", XT, YT)
                    Addline1(420 + 200 * (ct1 - 1), -350, 420 + 200 * ct1, -350, "LA.KHAC", XT, YT)

                    'Add text Đường kính + Trọng lượng
                    Add_Text_L_SMText2_32(XT, YT - 0, "Đường kính thép (mm):", 25, "LA.TEXT")
                    ' Values go at X 500 + 200 × (ct1 − 1) in the rows at 0, −100, −200 and −300;
                    ' "%%c" is AutoCAD's code for the diameter symbol.
                    Dim DK As String = "%%c" & Dai(ct1).ToString.Trim
                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 0, DK, 25, "LA.TEXT")

                    Add_Text_L_SMText2_32(XT, YT - 100, "Trọng lượng thép (kg):", 25, "LA.TEXT")
                    Dim TL1 As String = Math.Round(TL(ct1), 2).ToString.Trim
                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 100, TL1, 25, "LA.TEXT")

                    ' Length is the weight divided by a fixed factor for each listed diameter. Ø6
                    ' and Ø8 get a value but no text on the table, and any diameter not listed
                    ' keeps an empty Dai_thep.
                    Add_Text_L_SMText2_32(XT, YT - 200, "Chiều dài thép (m):", 25, "LA.TEXT")
                    Dim Dai_thep As String = ""
                    If Dai(ct1) = 6 Then
                        Dai_thep = Math.Round(TL(ct1) / 0.22195404, 2).ToString.Trim
                    Else
                        If Dai(ct1) = 8 Then
                            Dai_thep = Math.Round(TL(ct1) / 0.39458496, 2).ToString.Trim
                        Else
                            If Dai(ct1) = 10 Then
                                Dai_thep = Math.Round(TL(ct1) / 0.616539, 2).ToString.Trim
                                Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                            Else
                                If Dai(ct1) = 12 Then
                                    Dai_thep = Math.Round(TL(ct1) / 0.88781616, 2).ToString.Trim
                                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                Else
                                    If Dai(ct1) = 14 Then
                                        Dai_thep = Math.Round(TL(ct1) / 1.20841644, 2).ToString.Trim
                                        Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                    Else
                                        If Dai(ct1) = 16 Then
                                            Dai_thep = Math.Round(TL(ct1) / 1.57833984, 2).ToString.Trim
                                            Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                        Else
                                            If Dai(ct1) = 18 Then
                                                Dai_thep = Math.Round(TL(ct1) / 1.9975863600000001, 2).ToString.Trim
                                                Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                            Else
                                                If Dai(ct1) = 20 Then
                                                    Dai_thep = Math.Round(TL(ct1) / 2.466156, 2).ToString.Trim
                                                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                                Else
                                                    If Dai(ct1) = 22 Then
                                                        Dai_thep = Math.Round(TL(ct1) / 2.98404876, 2).ToString.Trim
                                                        Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                                    Else
                                                        If Dai(ct1) = 25 Then
                                                            Dai_thep = Math.Round(TL(ct1) / 3.85336875, 2).ToString.Trim
                                                            Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                                        Else
                                                            If Dai(ct1) = 28 Then
                                                                Dai_thep = Math.Round(TL(ct1) / 4.83366576, 2).ToString.Trim
                                                                Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                                            Else
                                                                If Dai(ct1) = 32 Then
                                                                    Dai_thep = Math.Round(TL(ct1) / 6.31335936, 2).ToString.Trim
                                                                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 200, Dai_thep, 25, "LA.TEXT")
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The stock-bar count is the length over 11.7, rounded up: 50 m gives 4.27, so
                    ' 5 bars.
                    Dim SO_TEP_12 As Decimal = Math.Ceiling(CDbl(Dai_thep) / 11.7)
                    Add_Text_L_SMText2_32(XT, YT - 300, "Số lượng thép 11.7m (cây):", 25, "LA.TEXT")
                    ' Ø6 and Ø8 rows get no bar count.
                    If Dai(ct1) = 6 Then
                        GoTo Thoat1
                    Else
                        If Dai(ct1) = 8 Then
                            GoTo Thoat1
                        End If
                    End If

                    ' A diameter with no length gets no stock-bar count.
                    If Dai_thep = "" Then GoTo Thoat1
                    Add_Text_L_SMText2_32(XT + 500 + 200 * (ct1 - 1), YT - 300, SO_TEP_12, 25, "LA.TEXT")
Thoat1:
                    '------------------------------------------------------------------------
                    '--------------- Tổng hợp cho file dự toán ------------------------------
                    '------------------------------------------------------------------------

                    Dim Thep_6 As Decimal
                    Dim Thep_8 As Decimal
                    Dim Thep_10 As Decimal
                    Dim Thep_12 As Decimal
                    Dim Thep_14 As Decimal
                    Dim Thep_16 As Decimal
                    Dim Thep_18 As Decimal
                    Dim Thep_20 As Decimal
                    Dim Thep_22 As Decimal
                    Dim Thep_25 As Decimal
                    Dim Thep_28 As Decimal
                    Dim Thep_32 As Decimal
                    Dim Thep_36 As Decimal
                    Dim Thep_40 As Decimal

                    ' In VB a local declared inside a loop without an initializer keeps its value
                    ' from one pass to the next. So each Thep_ value set for an earlier diameter
                    ' is still held when the totals are built, and after the last pass the totals
                    ' cover every listed diameter. The rounded weight is turned into text and then
                    ' back into a Decimal.
                    If Dai(ct1) = 6 Then
                        Thep_6 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 8 Then
                        Thep_8 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 10 Then
                        Thep_10 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 12 Then
                        Thep_12 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 14 Then
                        Thep_14 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 16 Then
                        Thep_16 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 18 Then
                        Thep_18 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 20 Then
                        Thep_20 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 22 Then
                        Thep_22 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 25 Then
                        Thep_25 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 28 Then
                        Thep_28 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 32 Then
                        Thep_32 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 36 Then
                        Thep_36 = Math.Round(TL(ct1), 2).ToString.Trim
                    ElseIf Dai(ct1) = 40 Then
                        Thep_40 = Math.Round(TL(ct1), 2).ToString.Trim
                    End If

                    ' + binds tighter than &, so the weights are added before the text is joined.
                    ' The groups are Ø6–10, Ø12–18 and Ø20–40.
                    Tong_Ded_10 = "Tổng hợp thép D<=10: " & Thep_6 + Thep_8 + Thep_10 & " kg"
                    Tong_Ded_18 = "Tổng hợp thép D<=18: " & Thep_12 + Thep_14 + Thep_16 + Thep_18 & " kg"
                    Tong_Tren_18 = "Tổng hợp thép D>18: " & Thep_20 + Thep_22 + Thep_25 + Thep_28 + Thep_32 + Thep_36 + Thep_40 & " kg"
                Next

                ' Only the strings built on the last pass are drawn, 500, 600 and 700 units below
                ' the picked point; because the Thep_ values carry over, these strings cover all
                ' diameters.
                Add_Text_L_SMText2_32(XT, YT - 500, Tong_Ded_10, 25, "LA.TEXT")
                Add_Text_L_SMText2_32(XT, YT - 600, Tong_Ded_18, 25, "LA.TEXT")
                Add_Text_L_SMText2_32(XT, YT - 700, Tong_Tren_18, 25, "LA.TEXT")

                If So_Loai_Thep < 6 Then
                    For ctdd = 1 To So_Loai_Thep
                        Dim ketquathep As String
                        If Dai(ctdd) < 10 Then
                            ketquathep = "%%c" & Dai(ctdd).ToString.Trim & " : " & Math.Round(TL(ctdd), 2).ToString.Trim
                        Else
                            ketquathep = "%%c" & Dai(ctdd).ToString.Trim & ": " & Math.Round(TL(ctdd), 2).ToString.Trim
                        End If
                    Next
                Else
                    For ctdd = 1 To 5
                        Dim ketquathep As String
                        If Dai(ctdd) < 10 Then
                            ketquathep = "%%c" & Dai(ctdd).ToString.Trim & " : " & Math.Round(TL(ctdd), 2).ToString.Trim
                        Else
                            ketquathep = "%%c" & Dai(ctdd).ToString.Trim & ": " & Math.Round(TL(ctdd), 2).ToString.Trim
                        End If
                    Next
                    For ctdd = 1 To So_Loai_Thep - 5
                        Dim ketquathep As String
                        If Dai(ctdd) < 10 Then
                            ketquathep = "%%c" & Dai(ctdd + 5).ToString.Trim & " : " & Math.Round(TL(ctdd + 5), 2).ToString.Trim
                        Else
                            ketquathep = "%%c" & Dai(ctdd + 5).ToString.Trim & ": " & Math.Round(TL(ctdd + 5), 2).ToString.Trim
                        End If
                    Next
                End If
                ' Reports how many duplicate blocks were left out, and only when there were any.
                If CT_Loi > 0 Then MsgBox("Có " & CT_Loi & " Block thống kê bị trùng và đã được loại ra khỏi kết quả!", MsgBoxStyle.Information, "Thông báo:")
Ket_Thuc:
            End If
            Ed1.WriteMessage("Thank you for using!")
            Tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Prompts for a point, with the given message on a new line. The point is returned even when
    ''' the prompt is cancelled, so callers must check SYS_GET_OUT, which is set only on Cancel; any
    ''' other status leaves it False.
    ''' </summary>
    Function Get_Points(ByVal tPromt As String) As Point3d
        SYS_GET_OUT = False
        Dim CurDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim CurDwg As Database = CurDoc.Database
        Dim PPR As PromptPointResult
        Dim PPO As New PromptPointOptions("")
        PPO.Message = vbLf & tPromt
        PPR = CurDoc.Editor.GetPoint(PPO)
        Get_Points = PPR.Value
        If PPR.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Exit Function
        End If
    End Function
End Class
