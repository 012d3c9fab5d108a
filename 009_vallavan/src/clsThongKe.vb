' Two AutoCAD commands work on schedule blocks whose definition name starts with "TH." followed by
' a shape number. EDD_SXCAD reads a selected block's attributes, shows an edit dialog, recomputes
' DAI from a shape-specific formula, and writes back SLA, DT (DAI × SLA / 1000) and TL (DK² ×
' 0.006165376 × DT); with several blocks selected it applies shared values and renumbers SH by
' height. THT_SXCAD sums TL per DK value over the selected blocks, drops blocks stacked on an
' earlier one, and draws a summary table at a picked point. Both rely on module-level SYS_
' globals, which carry dialog results, configuration and cancel flags between these methods and
' the forms.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Command container with no instance fields; its methods exchange data only through the SYS_
''' globals and the drawing itself.
''' </summary>
Public Class clsThongKe
    ''' <summary>
    ''' UsePickSet lets the command see blocks already selected when it starts. With one block it
    ''' edits that block in full; with several it applies only the shared values.
    ''' </summary>
    <CommandMethod("EDD_SXCAD", CommandFlags.UsePickSet)> _
    Public Sub Hieu_Chinh_Thong_Ke()
        ' Every failing statement is skipped and the next one runs, so a bad attribute value, a
        ' non-block object or a zero divisor does not stop the command; control still reaches
        ' Ket_Thuc and the transaction commits whatever was already written.
        On Error Resume Next
        ' Refreshes the configuration globals from disk at the start of every run, before any
        ' dialog is shown.
        Call Load_Config()

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' All reads and writes go through this one transaction, which is committed at Ket_Thuc on
        ' every path, including the early jumps after a cancelled dialog.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ' An empty selection skips both branches and falls through to the commit.
            Dim objIDs As ObjectIdCollection = Get_Selection()
            If objIDs.Count > 0 Then
                ' A single block gets the full edit dialog; more than one block takes the batch
                ' branch below.
                If objIDs.Count = 1 Then
                    Dim objId As ObjectId = objIDs.Item(0)
                    Dim blkref As BlockReference
                    Dim blkrecTK As BlockTableRecord
                    ' Opens the reference and then its definition, both read-only; the
                    ' definition's name carries the shape id.
                    blkref = acTrans.GetObject(objId, OpenMode.ForRead)
                    blkrecTK = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
                    Dim nameBlock As String = blkrecTK.Name
                    ' The shape id is the text after the first three characters, so "TH.12" gives
                    ' 12 and a bare "TH." gives Val("") = 0. It is stored in SYS_TkID before the
                    ' prefix is checked.
                    SYS_TkID = Val(Microsoft.VisualBasic.Right(nameBlock, Len(nameBlock) - 3))
                    ' A name without the TH. prefix is rejected with a message, and the command
                    ' then commits without changes.
                    If (Microsoft.VisualBasic.Left(nameBlock, 3) <> "TH.") Then
                        MsgBox("Block bạn chọn không hợp lệ!", vbCritical, "Lỗi:")
                    Else
                        Dim attColl As AttributeCollection = blkref.AttributeCollection
                        Dim sH As String = ""
                        ' Attributes the block lacks stay 0 or empty. Val keeps only the leading
                        ' number of a value, so "12mm" reads as 12.
                        Dim DK, SL_1, SLA, L_1, L_2, L_3, L_4, L_5, L_6, L_7, M_, R_, D, H_, A_, A_1, A_2 As Decimal
                        Dim Dai As Int32
                        ' One read pass over the attributes. Shape 67 takes its first length from
                        ' BUOC and its count from SV instead of L1 and SL1; every other tag is
                        ' read the same way for all shapes.
                        For Each idAtt As ObjectId In attColl
                            Dim attTk As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForRead)
                            Dim tag As String = attTk.Tag
                            Dim valueTag As String = attTk.TextString
                            Select Case SYS_TkID
                                Case 67
                                    If tag = "BUOC" Then
                                        L_1 = Val(valueTag)
                                    End If
                                    If tag = "SV" Then
                                        SL_1 = Val(valueTag)
                                    End If
                                Case Else
                                    If tag = "L1" Then
                                        L_1 = Val(valueTag)
                                    End If
                                    If tag = "SL1" Then
                                        SL_1 = Val(valueTag)
                                    End If
                            End Select
                            If tag = "SH" Then
                                sH = valueTag
                            End If
                            If tag = "DK" Then
                                DK = Val(valueTag)
                            End If
                            If tag = "L2" Then
                                L_2 = Val(valueTag)
                            End If
                            If tag = "L3" Then
                                L_3 = Val(valueTag)
                            End If
                            If tag = "L4" Then
                                L_4 = Val(valueTag)
                            End If
                            If tag = "L5" Then
                                L_5 = Val(valueTag)
                            End If
                            If tag = "L6" Then
                                L_6 = Val(valueTag)
                            End If
                            If tag = "L7" Then
                                L_7 = Val(valueTag)
                            End If
                            If tag = "M" Then
                                M_ = Val(valueTag)
                            End If
                            If tag = "R" Then
                                R_ = Val(valueTag)
                            End If
                            If tag = "D" Then
                                D = Val(valueTag)
                            End If
                            If tag = "H" Then
                                H_ = Val(valueTag)
                            End If
                            If tag = "A" Then
                                A_ = Val(valueTag)
                            End If
                            If tag = "A1" Then
                                A_1 = Val(valueTag)
                            End If
                            If tag = "A2" Then
                                A_2 = Val(valueTag)
                            End If
                            If tag = "SLA" Then
                                SLA = Val(valueTag)
                            End If
                            ' DAI is read into an Int32, and in this path only shape 1 uses it, as
                            ' the prefill of its L2 box.
                            If tag = "DAI" Then
                                Dai = Val(valueTag)
                            End If
                        Next
                        ' SLCK is the total SLA divided by SL1, e.g. 40 / 4 = 10. A zero SL1 makes
                        ' Decimal.Divide raise, and the skipped statement leaves SYS_SLCK as it
                        ' was.
                        SYS_SLCK = Decimal.Divide(SLA, SL_1)
                        ' Dialog boxes are prefilled as text through VB's implicit conversions. In
                        ' every case below, the Boolean positions passed to Control_Enable line up
                        ' with the boxes that case fills: L1 to L7, then M, R, D and H.
                        Dim thongke_edit As New frm_edit_tk
                        thongke_edit.txtSH.Text = sH
                        thongke_edit.txtDK.Text = DK
                        thongke_edit.txtSL1.Text = SL_1
                        ' The displayed count is truncated, so 42 / 4 = 10.5 shows as 10.
                        thongke_edit.txtSLCK.Text = Int(Decimal.Divide(SLA, SL_1))
                        Select Case SYS_TkID
                            Case 1
                                Call Control_Enable(thongke_edit, False, True)
                                ' Shape 1 shows its stored DAI in the L2 box, and after editing
                                ' its DAI is taken straight from SYS_L2.
                                thongke_edit.txtL2.Text = Dai
                            Case 2
                                Call Control_Enable(thongke_edit, False, True)
                                thongke_edit.txtL2.Text = L_2
                            Case 3, 4, 5
                                Call Control_Enable(thongke_edit, False, True, False, False, False, False, False, True)
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtM.Text = M_
                            Case 6, 18, 42, 59, 60, 61
                                Call Control_Enable(thongke_edit, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                            Case 7, 8, 13, 14, 19, 20
                                Call Control_Enable(thongke_edit, True, True, False, False, False, False, False, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtM.Text = M_
                            Case 9, 10, 15, 17, 21, 28, 38, 39, 40, 43, 47, 48, 53, 55, 62, 63, 64
                                Call Control_Enable(thongke_edit, True, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                            Case 11, 12, 23, 27, 31, 35, 49, 54, 56, 57, 58
                                Call Control_Enable(thongke_edit, True, True, True, False, False, False, False, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtM.Text = M_
                            Case 16
                                Call Control_Enable(thongke_edit, False, False, False, False, False, False, False, True, False, True)
                                thongke_edit.txtD.Text = D
                                thongke_edit.txtM.Text = M_
                            Case 22
                                Call Control_Enable(thongke_edit, True, True, True, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtL4.Text = L_4
                                thongke_edit.txtL5.Text = L_5
                            Case 24, 25, 34, 37, 50, 65
                                Call Control_Enable(thongke_edit, True, True, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtL4.Text = L_4
                            Case 26, 32, 44, 51, 52, 66
                                Call Control_Enable(thongke_edit, True, True, True, True, False, False, False, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtL4.Text = L_4
                                thongke_edit.txtM.Text = M_
                            Case 29
                                Call Control_Enable(thongke_edit, True, False, False, False, False, False, False, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtM.Text = M_
                            Case 33
                                Call Control_Enable(thongke_edit, True, True, False, False, False, False, False, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtM.Text = M_
                                thongke_edit.txtR.Text = R_
                            Case 41
                                Call Control_Enable(thongke_edit, True, True, False, False, False, False, False, False, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtR.Text = R_
                            Case 45
                                Call Control_Enable(thongke_edit, True, True, True, True, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtL4.Text = L_4
                                thongke_edit.txtL5.Text = L_5
                                thongke_edit.txtL6.Text = L_6
                            Case 46
                                Call Control_Enable(thongke_edit, True, True, True, True, True, True, True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtL3.Text = L_3
                                thongke_edit.txtL4.Text = L_4
                                thongke_edit.txtL5.Text = L_5
                                thongke_edit.txtL6.Text = L_6
                                thongke_edit.txtL7.Text = L_7
                            Case 30
                                ' Shapes 30 and 36 leave the ninth and tenth positions at their
                                ' defaults and set the eleventh, which matches the H box they
                                ' fill.
                                Call Control_Enable(thongke_edit, True, False, False, False, False, False, False, True, , , True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtM.Text = M_
                                thongke_edit.txtH.Text = H_
                            Case 36
                                Call Control_Enable(thongke_edit, True, True, False, False, False, False, False, True, , , True)
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtL2.Text = L_2
                                thongke_edit.txtM.Text = M_
                                thongke_edit.txtH.Text = H_
                            ' Shape 67 overrides the count boxes: SL1 shows the SV value, and SLCK
                            ' shows the total SLA rather than the divided value.
                            Case 67
                                Call Control_Enable(thongke_edit, True, False, False, False, False, False, False, False, False, True)
                                thongke_edit.txtSL1.Text = SL_1
                                thongke_edit.txtL1.Text = L_1
                                thongke_edit.txtD.Text = D
                                thongke_edit.txtSLCK.Text = SLA
                        End Select
                        ' The dialog is modal, so the code below runs only after it closes.
                        Application.ShowModalDialog(thongke_edit)
                        ' An empty response ends the command with nothing written and jumps past
                        ' all write-back to the commit.
                        If SYS_Dialog_Reponse = "" Then GoTo Ket_Thuc
                        ' From here on the formulas read the SYS_ globals, not the locals read
                        ' from the block, so the values left by the dialog are the ones that
                        ' count. Dai is Int32, so each result rounds to the nearest whole number.
                        Select Case SYS_TkID
                            Case 1, 2
                                Dai = SYS_L2
                            Case 3, 4, 5
                                ' For example, L2 1000 and M 100 give 1000 + 2 × 100 = 1200.
                                Dai = SYS_L2 + 2 * SYS_M
                            Case 6, 18, 59, 60, 61
                                Dai = SYS_L1 + SYS_L2
                            Case 42
                                Dai = 2 * SYS_L1 + SYS_L2
                            Case 7, 19
                                Dai = SYS_L1 + SYS_L2 + SYS_M
                            Case 8, 20
                                Dai = SYS_L1 + SYS_L2 + 2 * SYS_M
                            Case 13
                                Dai = SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                            Case 14
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                            Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64
                                Dai = SYS_L1 + SYS_L2 + SYS_L3
                            Case 15, 28, 38, 43
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + SYS_L3
                            Case 11, 49, 54, 56, 57
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + SYS_M
                            Case 12, 23, 27, 31, 58
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_M
                            Case 35
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + SYS_L3 + 2 * SYS_M
                            Case 16
                                ' Shape 16 uses 3.14 for π: D 200 and M 100 give 628 + 200 = 828.
                                Dai = 3.14 * SYS_D + 2 * SYS_M
                            Case 22
                                Dai = SYS_L1 + SYS_L2 + 2 * SYS_L3 + SYS_L4 + SYS_L5
                            Case 24, 25, 37, 50, 65
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4
                            Case 34
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_L3 + SYS_L4
                            Case 26, 32, 52
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + 2 * SYS_M
                            Case 44, 51, 66
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + SYS_L4 + SYS_M
                            Case 29
                                Dai = 2 * SYS_L1 + 2 * SYS_M
                            Case 33
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + 2 * SYS_M + 3.14 * SYS_R
                            Case 41
                                Dai = 2 * SYS_L1 + 2 * SYS_L2 + 3.14 * SYS_R
                            Case 45
                                Dai = SYS_L1 + SYS_L2 + 2 * SYS_L3 + 2 * SYS_L4 + SYS_L5 + SYS_L6
                            Case 46
                                Dai = SYS_L1 + SYS_L2 + SYS_L3 + 2 * SYS_L4 + 2 * SYS_L5 + SYS_L6 + SYS_L7
                            Case 30
                                Dai = 4 * SYS_L1 + 2 * SYS_M
                            Case 36
                                Dai = SYS_L1 + 2 * SYS_L2 + 2 * SYS_M
                            Case 67
                                ' Shape 67 multiplies the length of one turn, the root of (π·D)² +
                                ' L1², by the count in SYS_SL1. D 100, L1 50 and SL1 10 give
                                ' √(98696 + 2500) ≈ 318.1, times 10 ≈ 3181.
                                Dai = Math.Pow(Math.Pow(SYS_D, 2) * Math.PI ^ 2 + Math.Pow(SYS_L1, 2), 0.5) * SYS_SL1
                        End Select
                        ' The raw length goes to Hieu_Chinh_Chieu_Daitk together with the
                        ' diameter, and its result replaces Dai before any quantity uses it.
                        Dai = Hieu_Chinh_Chieu_Daitk(Dai, SYS_DK)
                        ' The total count is the per-set count times the sets, e.g. SL1 4 × SLCK
                        ' 10 = 40. Shape 67 already folds its count into Dai, so its total is just
                        ' SYS_SLCK, and its SL1 attribute is written as 1 below.
                        SLA = SYS_SL1 * SYS_SLCK
                        If SYS_TkID = 67 Then SLA = 1 * SYS_SLCK
                        ' DT = Dai × SLA / 1000, e.g. 3000 × 20 / 1000 = 60.
                        Dim Khoi_Luong As Decimal = Decimal.Divide(Dai * SLA, 1000)
                        ' TL = DK² × 0.006165376 × DT. For DK 12 and DT 60 this gives 144 ×
                        ' 0.006165376 × 60 ≈ 53.27 after the rounding below.
                        Dim Tong_Long As Decimal = SYS_DK ^ 2 * 0.006165376 * Khoi_Luong
                        ' A blank SH left in the dialog keeps the mark read from the block.
                        If SYS_SH = "" Then
                            SYS_SH = sH
                        End If
                        ' The second pass opens each attribute for write and overwrites every
                        ' known tag from the globals and the new results. Tags the block lacks are
                        ' simply never met, and unknown tags are left as they are.
                        For Each idAtt As ObjectId In attColl
                            Dim attTk As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForWrite)
                            Dim tag As String = attTk.Tag
                            Dim valueTag As String = attTk.TextString
                            Select Case SYS_TkID
                                Case 67
                                    ' Shape 67 keeps its count in SV and its L1 value in BUOC, so
                                    ' SL1 is pinned to 1 to keep SLA from counting it twice.
                                    If tag = "SL1" Then attTk.TextString = 1
                                    If tag = "BUOC" Then attTk.TextString = SYS_L1
                                    If tag = "SV" Then attTk.TextString = SYS_SL1
                                Case Else
                                    If tag = "SL1" Then attTk.TextString = SYS_SL1
                                    If tag = "L1" Then attTk.TextString = SYS_L1
                            End Select

                            If tag = "SH" Then attTk.TextString = SYS_SH
                            If tag = "DK" Then attTk.TextString = SYS_DK
                            If tag = "L2" Then attTk.TextString = SYS_L2
                            If tag = "L3" Then attTk.TextString = SYS_L3
                            If tag = "L4" Then attTk.TextString = SYS_L4
                            If tag = "L5" Then attTk.TextString = SYS_L5
                            If tag = "L6" Then attTk.TextString = SYS_L6
                            If tag = "L7" Then attTk.TextString = SYS_L7
                            If tag = "M" Then attTk.TextString = SYS_M
                            If tag = "R" Then attTk.TextString = SYS_R
                            If tag = "D" Then attTk.TextString = SYS_D
                            If tag = "H" Then attTk.TextString = SYS_H
                            If tag = "A" Then attTk.TextString = SYS_A
                            If tag = "A1" Then attTk.TextString = SYS_A1
                            If tag = "A2" Then attTk.TextString = SYS_A2
                            If tag = "DAI" Then attTk.TextString = Dai
                            If tag = "SLA" Then attTk.TextString = SLA
                            ' DT and TL are stored rounded to two decimals, while Dai and SLA are
                            ' stored as computed.
                            If tag = "DT" Then attTk.TextString = Math.Round(Khoi_Luong, 2)
                            If tag = "TL" Then attTk.TextString = Math.Round(Tong_Long, 2)
                        Next
                    End If
                Else
                    ' Batch edit shows one dialog for all blocks. Afterwards only SH, DK, SL1 and
                    ' SLCK are taken from the globals, and a zero or empty value means each block
                    ' keeps its own.
                    Dim frm_Edit_TK As New frm_thongke
                    Application.ShowModalDialog(frm_Edit_TK)
                    If SYS_Dialog_Reponse = "" Then GoTo Ket_Thuc
                    ' If all four batch values are empty or zero there is nothing to apply, so the
                    ' command ends without writing.
                    If (SYS_SH = "") And (SYS_DK = 0) And (SYS_SL1 = 0) And (SYS_SLCK = 0) Then GoTo Ket_Thuc
                    ' Holds the Y position of each selected object, starting at slot 1; slot 0 is
                    ' unused.
                    Dim Mang_Cao_Do(1000) As Decimal
                    Dim Loop_Block As Int32 = 0
                    ' Loop_Block counts every selected object, including ones without the TH.
                    ' prefix, so those still take up a rank for the SH numbering.
                    For Each objects As ObjectId In objIDs
                        Dim blkref As BlockReference = acTrans.GetObject(objects, OpenMode.ForRead)
                        Loop_Block = Loop_Block + 1
                        Mang_Cao_Do(Loop_Block) = blkref.Position.Y
                    Next
                    ' Exchange sort into descending Y, so slot 1 holds the highest block: Y 100,
                    ' 300 and 200 become 300, 200 and 100. These ranks drive the SH renumbering
                    ' below.
                    For Loop_I As Integer = 1 To Loop_Block - 1
                        For Loop_K As Integer = Loop_I + 1 To Loop_Block
                            If Mang_Cao_Do(Loop_I) < Mang_Cao_Do(Loop_K) Then
                                Dim Gia_Tri_Trung_Gian As Decimal = Mang_Cao_Do(Loop_I)
                                Mang_Cao_Do(Loop_I) = Mang_Cao_Do(Loop_K)
                                Mang_Cao_Do(Loop_K) = Gia_Tri_Trung_Gian
                            End If
                        Next
                    Next
                    ' Second pass over the same objects. Blocks without the TH. prefix are skipped
                    ' here, though they still hold a rank in Mang_Cao_Do.
                    For Each objects As ObjectId In objIDs
                        Dim blkref As BlockReference = acTrans.GetObject(objects, OpenMode.ForRead)
                        Dim blkrecTK As BlockTableRecord
                        blkrecTK = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
                        Dim nameBlock As String = blkrecTK.Name
                        SYS_TkID = Val(Microsoft.VisualBasic.Right(nameBlock, Len(nameBlock) - 3))
                        If (Microsoft.VisualBasic.Left(nameBlock, 3) <> "TH.") Then
                        Else
                            Dim attColl As AttributeCollection = blkref.AttributeCollection
                            ' All batch values are Int32, so Val results round to whole numbers
                            ' here, unlike the Decimal locals of the single-block path.
                            Dim Temp_DK As Int32
                            Dim Temp_SL1 As Int32
                            Dim Temp_SLA As Int32
                            Dim Dai As Int32
                            Dim Temp_L1 As Int32
                            Dim Temp_L2 As Int32
                            Dim Temp_L3 As Int32
                            Dim Temp_L4 As Int32
                            Dim Temp_L5 As Int32
                            Dim Temp_L6 As Int32
                            Dim Temp_L7 As Int32
                            Dim Temp_M As Int32
                            Dim Temp_R As Int32
                            Dim Temp_D As Int32
                            Dim Temp_H As Int32
                            Dim Temp_A As Int32
                            Dim Temp_A1 As Int32
                            Dim Temp_A2 As Int32
                            Dim Temp_BUOC As Int32
                            Dim Temp_SV As Int32
                            ' Unlike the single-block path, L1 and SL1 are read for every shape,
                            ' and BUOC and SV are read alongside them.
                            For Each idAtt As ObjectId In attColl
                                Dim attTk As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForRead)
                                Dim tag As String = attTk.Tag
                                Dim valueTag As String = attTk.TextString
                                If tag = "DK" Then Temp_DK = Val(valueTag)
                                If tag = "SL1" Then Temp_SL1 = Val(valueTag)
                                If tag = "SLA" Then Temp_SLA = Val(valueTag)
                                If tag = "L1" Then Temp_L1 = Val(valueTag)
                                If tag = "L2" Then Temp_L2 = Val(valueTag)
                                If tag = "L3" Then Temp_L3 = Val(valueTag)
                                If tag = "L4" Then Temp_L4 = Val(valueTag)
                                If tag = "L5" Then Temp_L5 = Val(valueTag)
                                If tag = "L6" Then Temp_L6 = Val(valueTag)
                                If tag = "L7" Then Temp_L7 = Val(valueTag)
                                If tag = "M" Then Temp_M = Val(valueTag)
                                If tag = "R" Then Temp_R = Val(valueTag)
                                If tag = "D" Then Temp_D = Val(valueTag)
                                If tag = "H" Then Temp_H = Val(valueTag)
                                If tag = "A" Then Temp_A = Val(valueTag)
                                If tag = "A1" Then Temp_A1 = Val(valueTag)
                                If tag = "A2" Then Temp_A2 = Val(valueTag)
                                If tag = "BUOC" Then Temp_BUOC = Val(valueTag)
                                If tag = "SV" Then Temp_SV = Val(valueTag)
                            Next
                            ' This is the same table as the single-block path, plus id 0 (a "TH."
                            ' name with no digits). Shape 67 takes its pitch and turns from BUOC and SV.
                            Select Case SYS_TkID
                                Case 0, 1, 2
                                    Dai = Temp_L2
                                Case 3, 4, 5
                                    Dai = Temp_L2 + 2 * Temp_M
                                Case 6, 18, 59, 60, 61
                                    Dai = Temp_L1 + Temp_L2
                                Case 42
                                    Dai = 2 * Temp_L1 + Temp_L2
                                Case 7, 19
                                    Dai = Temp_L1 + Temp_L2 + Temp_M
                                Case 8, 20
                                    Dai = Temp_L1 + Temp_L2 + 2 * Temp_M
                                Case 13
                                    Dai = Temp_L1 + 2 * Temp_L2 + 2 * Temp_M
                                Case 14
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + 2 * Temp_M
                                Case 9, 10, 17, 21, 39, 40, 47, 48, 53, 55, 62, 63, 64
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3
                                Case 15, 28, 38, 43
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + Temp_L3
                                Case 11, 49, 54, 56, 57
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + Temp_M
                                Case 12, 23, 27, 31, 58
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + 2 * Temp_M
                                Case 35
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + Temp_L3 + 2 * Temp_M
                                Case 16
                                    Dai = 3.14 * Temp_D + 2 * Temp_M
                                Case 22
                                    Dai = Temp_L1 + Temp_L2 + 2 * Temp_L3 + Temp_L4 + Temp_L5
                                Case 24, 25, 37, 50, 65
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + Temp_L4
                                Case 34
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + 2 * Temp_L3 + Temp_L4
                                Case 26, 32, 52
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + Temp_L4 + 2 * Temp_M
                                Case 44, 51, 66
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + Temp_L4 + Temp_M
                                Case 29
                                    Dai = 2 * Temp_L1 + 2 * Temp_M
                                Case 33
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + 2 * Temp_M + 3.14 * Temp_R
                                Case 41
                                    Dai = 2 * Temp_L1 + 2 * Temp_L2 + 3.14 * Temp_R
                                Case 45
                                    Dai = Temp_L1 + Temp_L2 + 2 * Temp_L3 + 2 * Temp_L4 + Temp_L5 + Temp_L6
                                Case 46
                                    Dai = Temp_L1 + Temp_L2 + Temp_L3 + 2 * Temp_L4 + 2 * Temp_L5 + Temp_L6 + Temp_L7
                                Case 30
                                    Dai = 4 * Temp_L1 + 2 * Temp_M
                                Case 36
                                    Dai = Temp_L1 + 2 * Temp_L2 + 2 * Temp_M
                                Case 67
                                    Dai = Math.Pow(Math.Pow(Temp_D, 2) * Math.PI ^ 2 + Math.Pow(Temp_BUOC, 2), 0.5) * Temp_SV
                            End Select
                            ' Recovers the per-set count from the stored totals, e.g. SLA 40 and
                            ' SL1 4 give 10, before any batch value overrides it.
                            Temp_SLA = Int(Temp_SLA / Temp_SL1)
                            ' Each batch value applies only when it is above zero, otherwise the
                            ' block keeps its own. For example, SYS_SL1 6 with SYS_SLCK 0 gives 6
                            ' × 10 = 60 at the total below.
                            If SYS_DK > 0 Then Temp_DK = SYS_DK
                            If SYS_SL1 > 0 Then Temp_SL1 = SYS_SL1
                            If SYS_SLCK > 0 Then Temp_SLA = SYS_SLCK
                            ' The same length adjustment as the single-block path, fed with the
                            ' diameter that will be written.
                            Dai = Hieu_Chinh_Chieu_Daitk(Dai, Temp_DK)
                            ' The total count is rebuilt from its parts, which may have been
                            ' overridden.
                            Temp_SLA = Temp_SL1 * Temp_SLA
                            ' DT and TL follow the single-block formulas, here from whole-number
                            ' inputs.
                            Dim Khoi_Luong As Decimal = (Dai * Temp_SLA) / 1000
                            Dim Tong_Long As Decimal = Temp_DK ^ 2 * 0.006165376 * Khoi_Luong
                            ' Only SH, DK, DAI, SL1, SLA, DT and TL are written; the shape
                            ' dimensions stay as stored.
                            For Each idAtt As ObjectId In attColl
                                Dim attTk As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForWrite)
                                Dim tag As String = attTk.Tag
                                ' SH is renumbered only when the dialog gave a starting mark;
                                ' otherwise each block keeps its own.
                                If tag = "SH" Then
                                    If SYS_SH <> "" Then
                                        ' New mark = starting mark + rank − 1. For example, a
                                        ' start of "5" on blocks at Y 300, 200 and 100 gives 5, 6
                                        ' and 7. Positions are compared after Int, and the first
                                        ' unused match wins, so blocks at the same whole Y take
                                        ' the next numbers in turn.
                                        For Ic = 1 To Loop_Block
                                            If Int(blkref.Position.Y) = Int(Mang_Cao_Do(Ic)) Then
                                                ' Val of a non-numeric start such as "A" is 0, so
                                                ' the marks then count up from 0.
                                                attTk.TextString = Val(SYS_SH) + Ic - 1
                                                ' Marks the used slot so that a later block at the
                                                ' same whole Y takes the next rank.
                                                Mang_Cao_Do(Ic) = Decimal.MinValue
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                If tag = "DK" Then attTk.TextString = Temp_DK
                                If tag = "DAI" Then attTk.TextString = Dai
                                If tag = "SL1" Then attTk.TextString = Temp_SL1
                                If tag = "SLA" Then attTk.TextString = Temp_SLA
                                If tag = "DT" Then attTk.TextString = Math.Round(Khoi_Luong, 2)
                                If tag = "TL" Then attTk.TextString = Math.Round(Tong_Long, 2)
                            Next
                        End If
                    Next
                End If
            End If
' Common exit for both branches and both cancel jumps: it prints the message and commits whatever
' was written.
Ket_Thuc:
            acEd.WriteMessage("Thanks for using!")
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Reads one fixed-length record into SYS_Config, with the record length taken from
    ''' Len(SYS_Config), so the file layout must match that structure. A missing file, or one that
    ''' fails to read, ends with A_Chieu_dai_noi_chongtk on SYS_Configtk set to 30; a good read
    ''' exits without touching it.
    ''' </summary>
    Public Sub Load_Config()
        Dim Config_Path As String
        Dim Config_Hanldle As Integer

        ' The file path is joined by plain concatenation, so the folder from Return_App_Path needs
        ' its trailing separator.
        Config_Path = Return_App_Path() + "tkt.arx"
        ' FreeFile supplies a file number not in use by VB's file functions.
        Config_Hanldle = FreeFile()
        If IO.File.Exists(Config_Path) Then
            Try
                FileOpen(Config_Hanldle, Config_Path, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(SYS_Config))
                FileGet(Config_Hanldle, SYS_Config)
                FileClose(Config_Hanldle)
            Catch ex As System.Exception
                FileClose(Config_Hanldle)
                IO.File.Delete(Config_Path)
                GoTo L_1000
            End Try
            Exit Sub
        End If
L_1000:
        ' Default applied when no config file exists or the one present failed to load.
        SYS_Configtk.A_Chieu_dai_noi_chongtk = 30
    End Sub

    ''' <summary>
    ''' THT_SXCAD sums TL per DK value over the selected TH. blocks and draws a table of weights,
    ''' lengths and stock-bar counts at a picked point.
    ''' </summary>
    <CommandMethod("THT_SXCAD")> _
    Public Sub TongHopThep()

        ' Errors are skipped as in EDD_SXCAD, so one bad block does not stop the totals.
        On Error Resume Next
        Dim L_T As Decimal
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Parallel arrays starting at slot 1: Info holds each distinct DK, and Value holds its
        ' summed TL. Loop_I counts the slots in use.
        Dim Array_Steel_Info(12) As Int32
        Dim Array_Steel_Value(12) As Decimal
        ' Insertion points of the blocks already counted, used to spot duplicates stacked on top
        ' of each other.
        Dim Steel_Point As New ArrayList
        Dim Loop_I As Int32 = 0
        SYS_GET_OUT = False
        ' If the setup call leaves SYS_GET_OUT True, the command exits before opening any
        ' transaction.
        Call Khoi_Tao_Moi_Truong_Do_Hoa()
        If SYS_GET_OUT = True Then Exit Sub
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim acSelFtr(0) As TypedValue
            ' DXF group 0 with "INSERT" limits the selection to block references.
            acSelFtr.SetValue(New TypedValue(0, "INSERT"), 0)
            Dim acSelFtr1 As New SelectionFilter(acSelFtr)
            ' Now display the prompt to select blocks, passing the filter
            Dim acSSPrompt As PromptSelectionResult = acEd.GetSelection(acSelFtr1)
            ' If the prompt status is OK, objects were selected
            If acSSPrompt.Status = PromptStatus.OK Then
                Dim acSSet As SelectionSet = acSSPrompt.Value
                Dim objIDs As ObjectId() = acSSet.GetObjectIds()
                Dim Dem_Trung As Int32 = 0
                For Each objects As ObjectId In objIDs
                    Dim blkref As BlockReference = acTrans.GetObject(objects, OpenMode.ForRead)
                    Dim blkrecTK As BlockTableRecord
                    blkrecTK = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
                    ' Non-TH blocks jump to L_1000 at the end of the loop body, so they are
                    ' neither summed nor recorded as points.
                    If (Microsoft.VisualBasic.Left(blkrecTK.Name, 3) <> "TH.") Then GoTo L_1000
                    Dim attColl As AttributeCollection = blkref.AttributeCollection
                    Dim Temp_Block_DK As Int32 = 0
                    Dim Temp_Block_TL As Decimal = 0
                    For Each idAtt As ObjectId In attColl
                        Dim attTk As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForRead)
                        Dim tag As String = attTk.Tag
                        Dim valueTag As String = attTk.TextString
                        ' L_T ends up as the height of the block's last attribute, and it sets the
                        ' duplicate tolerance below.
                        L_T = attTk.Height
                        If tag = "DK" Then Temp_Block_DK = Val(valueTag)
                        If tag = "TL" Then Temp_Block_TL = Val(valueTag)
                    Next
                    Dim Temp_Point As Point3d = blkref.Position
                    Dim Dem_Diem As Int32 = Steel_Point.Count
                    For Kdd As Int32 = 1 To Dem_Diem
                        Dim tDiem As Point3d = Steel_Point.Item(Kdd - 1)
                        ' A block whose X and Y both lie within 0.2 × L_T of an earlier kept block
                        ' is a duplicate; with height 25 the window is 5 units either way. It is
                        ' counted in Dem_Trung and skipped, so only the first block at a spot is
                        ' summed.
                        If Math.Abs(Temp_Point.X - tDiem.X) < 0.2 * L_T And Math.Abs(Temp_Point.Y - tDiem.Y) < 0.2 * L_T Then
                            Dem_Trung = Dem_Trung + 1
                            GoTo L_1000
                        End If
                    Next
                    Steel_Point.Add(Temp_Point)
                    Dim Flag As Boolean = False
                    ' Adds TL to the slot with the same DK or opens a new one; DK 12 blocks with
                    ' TL 10 and 5 make one slot holding 15.
                    For Ich = 1 To Loop_I
                        If Temp_Block_DK = Array_Steel_Info(Ich) Then
                            Array_Steel_Value(Ich) = Array_Steel_Value(Ich) + Temp_Block_TL
                            Flag = True
                            Exit For
                        End If
                    Next
                    If Flag = False Then
                        Loop_I = Loop_I + 1
                        Array_Steel_Info(Loop_I) = Temp_Block_DK
                        Array_Steel_Value(Loop_I) = Temp_Block_TL
                    End If
L_1000:
                Next
                ' Exchange sort into ascending DK, swapping both arrays together so each weight
                ' stays with its diameter.
                For Ip = 1 To Loop_I - 1
                    For Iad = Ip + 1 To Loop_I
                        If Array_Steel_Info(Ip) > Array_Steel_Info(Iad) Then
                            Dim Temp_Swap_01 As Int32 = Array_Steel_Info(Ip)
                            Dim Temp_Swap_02 As Decimal = Array_Steel_Value(Ip)
                            Array_Steel_Info(Ip) = Array_Steel_Info(Iad)
                            Array_Steel_Value(Ip) = Array_Steel_Value(Iad)
                            Array_Steel_Info(Iad) = Temp_Swap_01
                            Array_Steel_Value(Iad) = Temp_Swap_02
                        End If
                    Next
                Next

                SYS_GET_OUT = False
                ' Cancelling the point prompt sets SYS_GET_OUT and skips all drawing, and the
                ' transaction still commits.
                Dim Temp_P_Insert As Point3d = Get_Points("Chọn điểm chèn kết quả: ")
                If SYS_GET_OUT = False Then
                    Dim Insert_X As Decimal = Temp_P_Insert.X
                    Dim Insert_Y As Decimal = Temp_P_Insert.Y
                    Dim Press_1 As String = ""
                    Dim Press_2 As String = ""
                    Dim Press_3 As String = ""
                    ' One column per diameter. Each pass redraws the left label frame (x −50 to
                    ' 420, rows at y 50, −50, −150, −250 and −350), then the column's right edge
                    ' at 420 + 200 × Iad and its row segments; Iad 2 spans x 620 to 820. The
                    ' offsets are passed to Addline1 together with Insert_X and Insert_Y.
                    For Iad = 1 To Loop_I
                        Addline1(-50, 50, -50, -350, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420, 50, 420, -350, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(-50, 50, 420, 50, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(-50, -50, 420, -50, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(-50, -150, 420, -150, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(-50, -250, 420, -250, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(-50, -350, 420, -350, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * Iad, 50, 420 + 200 * Iad, -350, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * (Iad - 1), 50, 420 + 200 * Iad, 50, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * (Iad - 1), -50, 420 + 200 * Iad, -50, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * (Iad - 1), -150, 420 + 200 * Iad, -150, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * (Iad - 1), -250, 420 + 200 * Iad, -250, "LA.KHAC", Insert_X, Insert_Y)
                        Addline1(420 + 200 * (Iad - 1), -350, 420 + 200 * Iad, -350, "LA.KHAC", Insert_X, Insert_Y)
                        ' Row labels are redrawn on each pass at the same spot. Values sit at x
                        ' 500 + 200 × (Iad − 1), so the second diameter's text is at Insert_X +
                        ' 700.
                        Add_Text_L_SMText2_32(Insert_X, Insert_Y - 0, "Đường kính thép (mm):", 25, "LA.TEXT")
                        ' %%c is the AutoCAD control code for the diameter symbol placed before
                        ' the number.
                        Dim str_01 As String = "%%c" + Array_Steel_Info(Iad).ToString.Trim
                        Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 0, str_01, 25, "LA.TEXT")
                        '''Trọng lượng thép
                        Add_Text_L_SMText2_32(Insert_X, Insert_Y - 100, "Trọng lượng thép (kg):", 25, "LA.TEXT")
                        Dim str_02 As String = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 100, str_02, 25, "LA.TEXT")
                        '''Chiều dài thép
                        Add_Text_L_SMText2_32(Insert_X, Insert_Y - 200, "Chiều dài thép (m):", 25, "LA.TEXT")
                        Dim Temp_Chieu_dai As String = ""
                        ' Length is the summed TL divided by a per-diameter divisor equal to d² ×
                        ' 0.00616539 (for 12, 144 × 0.00616539 = 0.88781616), which undoes the TL
                        ' formula; 88.78 of size 12 gives 100.00. The length cell is drawn only
                        ' for 10 to 32; 6 and 8 compute it without drawing it, and 36 and 40 leave
                        ' it empty.
                        If Array_Steel_Info(Iad) = 6 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 0.22195404, 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 8 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 0.39458496, 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 10 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 0.616539, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 12 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 0.88781616, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 14 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 1.20841644, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 16 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 1.57833984, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 18 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 1.99758636, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 20 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 2.466156, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 22 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 2.98404876, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 25 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 3.85336875, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 28 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 4.83366576, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        ElseIf Array_Steel_Info(Iad) = 32 Then
                            Temp_Chieu_dai = (Math.Round(Array_Steel_Value(Iad) / 6.31335936, 2)).ToString.Trim
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 200, Temp_Chieu_dai, 25, "LA.TEXT")
                        End If
                        '''Số lượng thép 11.7m
                        Dim Temp_Chieu_dai_11 As Decimal = Math.Ceiling(Temp_Chieu_dai / 11.7)
                        ' Temp_Chieu_dai_11 is the length divided by 11.7 and rounded up, so
                        ' 100.00 / 11.7 ≈ 8.55 gives 9.
                        Add_Text_L_SMText2_32(Insert_X, Insert_Y - 300, "Số lượng thép 11.7m (cây):", 25, "LA.TEXT")
                        ' No stock-bar count is drawn for 6 and 8, or for a diameter with no length.
                        If Array_Steel_Info(Iad) = 6 Then
                        ElseIf Array_Steel_Info(Iad) = 8 Then
                        ElseIf Temp_Chieu_dai = "" Then
                        Else
                            Add_Text_L_SMText2_32(Insert_X + 500 + (Iad - 1) * 200, Insert_Y - 300, Temp_Chieu_dai_11, 25, "LA.TEXT")
                        End If
                        ' These are declared without initialisers inside the loop, so under VB
                        ' rules they keep their values across passes. Each ends holding its own
                        ' diameter's rounded weight, and the group totals below add them up.
                        Dim weight_D6 As Decimal
                        Dim weight_D8 As Decimal
                        Dim weight_D10 As Decimal
                        Dim weight_D12 As Decimal
                        Dim weight_D14 As Decimal
                        Dim weight_D16 As Decimal
                        Dim weight_D18 As Decimal
                        Dim weight_D20 As Decimal
                        Dim weight_D22 As Decimal
                        Dim weight_D25 As Decimal
                        Dim weight_D28 As Decimal
                        Dim weight_D32 As Decimal
                        Dim weight_D36 As Decimal
                        Dim weight_D40 As Decimal
                        ' The rounded weight is formatted to text and then converted back to
                        ' Decimal on assignment.
                        If Array_Steel_Info(Iad) = 6 Then
                            weight_D6 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 8 Then
                            weight_D8 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 10 Then
                            weight_D10 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 12 Then
                            weight_D12 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 14 Then
                            weight_D14 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 16 Then
                            weight_D16 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 18 Then
                            weight_D18 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 20 Then
                            weight_D20 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 22 Then
                            weight_D22 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 25 Then
                            weight_D25 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 28 Then
                            weight_D28 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 32 Then
                            weight_D32 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 36 Then
                            weight_D36 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        ElseIf Array_Steel_Info(Iad) = 40 Then
                            weight_D40 = (Math.Round(Array_Steel_Value(Iad), 2)).ToString.Trim
                        End If
                        ' Groups are 6–10, 12–18 and 20–40. A diameter outside the fourteen listed
                        ' is in no group.
                        Press_1 = "Tổng hợp thép D<=10: " & weight_D6 + weight_D8 + weight_D10 & " kg"
                        ' Because + binds tighter than &, each group's weights are summed as
                        ' numbers before the text is joined. The strings hold the running totals
                        ' as of this pass and are drawn once after the loop.
                        Press_2 = "Tổng hợp thép D<=18: " & weight_D12 + weight_D14 + weight_D16 + weight_D18 & " kg"
                        Press_3 = "Tổng hợp thép D>18: " & weight_D20 + weight_D22 + weight_D25 + weight_D28 + weight_D32 + weight_D36 + weight_D40 & " kg"

                    Next
                    ' Group totals go under the table, starting 500 below the picked point and 100
                    ' apart.
                    Add_Text_L_SMText2_32(Insert_X, Insert_Y - 500, Press_1, 25, "LA.TEXT")
                    Add_Text_L_SMText2_32(Insert_X, Insert_Y - 500 - 100, Press_2, 25, "LA.TEXT")
                    Add_Text_L_SMText2_32(Insert_X, Insert_Y - 500 - 200, Press_3, 25, "LA.TEXT")
                    ' Each diameter is formatted as %%c, the diameter, a colon and its rounded
                    ' weight, with a space before the colon for diameters under 10. With six or
                    ' more diameters, the first five are walked first and then the rest from slot
                    ' 6 on.
                    If Loop_I < 6 Then
                        For Ik = 1 To Loop_I
                            Dim Press As String = ""
                            If Array_Steel_Info(Ik) < 10 Then
                                Press = "%%c" + Array_Steel_Info(Ik).ToString.Trim + " : " + (Math.Round(Array_Steel_Value(Ik), 2)).ToString.Trim
                            Else
                                Press = "%%c" + Array_Steel_Info(Ik).ToString.Trim + ": " + (Math.Round(Array_Steel_Value(Ik), 2)).ToString.Trim
                            End If
                        Next
                    Else
                        For Iv = 1 To 5
                            Dim Press As String = ""
                            If Array_Steel_Info(Iv) < 10 Then
                                Press = "%%c" + Array_Steel_Info(Iv).ToString.Trim + " : " + (Math.Round(Array_Steel_Value(Iv), 2)).ToString.Trim
                            Else
                                Press = "%%c" + Array_Steel_Info(Iv).ToString.Trim + ": " + (Math.Round(Array_Steel_Value(Iv), 2)).ToString.Trim
                            End If
                        Next
                        For Iv = 1 To Loop_I - 5
                            Dim Press As String = ""
                            If Array_Steel_Info(Iv) < 10 Then
                                Press = "%%c" + Array_Steel_Info(Iv + 5).ToString.Trim + " : " + (Math.Round(Array_Steel_Value(Iv + 5), 2)).ToString.Trim
                            Else
                                Press = "%%c" + Array_Steel_Info(Iv + 5).ToString.Trim + ": " + (Math.Round(Array_Steel_Value(Iv + 5), 2)).ToString.Trim
                            End If
                        Next
                    End If
                    ' Duplicates skipped by position are reported once, at the end.
                    If Dem_Trung > 0 Then
                        MsgBox("Có " & Dem_Trung & " Block thống kê bị trùng và đã được loại ra khỏi kết quả!", vbInformation, "Thông báo:")
                    End If
                End If
            End If
            ' Reached on every path inside the transaction, including an empty or cancelled
            ' selection, so the commit always runs.
            acEd.WriteMessage("Thank you for using!")
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Prompts for a point on a new line and returns it. SYS_GET_OUT is reset first and set True
    ''' only on Cancel, and callers check that flag rather than the prompt status.
    ''' </summary>
    Public Function Get_Points(ByVal tPromt As String) As Point3d
        SYS_GET_OUT = False
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acDocEd As Editor = acDoc.Editor
        Dim pPtOpts As New PromptPointOptions("")
        ' Prompt for the point
        pPtOpts.Message = vbLf & tPromt
        Dim pPtRes As PromptPointResult
        pPtRes = acDocEd.GetPoint(pPtOpts)

        Dim Pt As Point3d

        ' Value is read before the status test, so on any non-OK result the returned point is
        ' whatever the result holds; only Cancel is flagged.
        Pt = pPtRes.Value
        If pPtRes.Status = PromptStatus.OK Then
        ElseIf pPtRes.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
        End If
        Return Pt
    End Function
End Class
