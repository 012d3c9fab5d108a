' Numbers pile blocks in an AutoCAD drawing and builds a coordinate table for them. The DSC_SXCAD
' command opens this form modelessly. Its select button reads the label settings from the text
' boxes and asks for sample blocks, whose names decide which plan blocks count as piles. It then
' asks for blocks on the plan, keeps those with a matching name, and places a label text at an
' offset from each insertion point, collecting labels and blocks in two parallel lists. Finally
' the user picks a point, and the same lists drive the table grid and rows; the form's settings
' are restored on load and saved on closing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Public Class frm_stt_coc
    ''' <summary>
    ''' Each run of the command creates a new form and shows it modelessly, so the drawing stays
    ''' usable while the form is open.
    ''' </summary>
    <CommandMethod("DSC_SXCAD")> _
    Public Sub DanhSoCoc()
        Dim frm As New frm_stt_coc
        frm.Show()
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        ' Focus is handed to the AutoCAD main window before prompting, since clicking the button
        ' leaves focus on the modeless form.
        Call SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor


        ' The lock is needed because a modeless form's handler runs outside a command context, and
        ' changing the drawing from there requires a document lock. Leaving through any Exit Sub
        ' below skips Commit, so trOuter is aborted when it is disposed.
        Using doc.LockDocument
        Using trOuter As Transaction = db.TransactionManager.StartTransaction()

            ' The text boxes are read with CDbl and CInt, which throw on non-numeric input. Text
            ' height sets the global table scale relative to 2.5: height 5 gives SYS_Scale 2, so
            ' the 70-unit-wide table is drawn 140 wide.
            Dim txtSize As Double = CDbl(txtHeight.Text)
            SYS_Scale = txtSize / 2.5
            SYS_Text_Heigth = txtSize

            Dim delx, dely As Double
            delx = CDbl(txtDeltaX.Text)
            dely = CDbl(txtDeltaY.Text)
            Dim strPrefix As String = txtPrefix.Text
            Dim strSuffix As String = txtSuffix.Text
            ' Modes 0 and 1 number repeated selections round by round. Modes 2 to 5 number a
            ' single selection after sorting it. Any other index, including -1 when nothing is
            ' chosen, numbers a single selection in selection order.
            Dim sortOption As Integer = Me.cbxSortOption.SelectedIndex
            Dim sttStart As Integer = CInt(txtNumStart.Text)
            Dim lstSTTCoc As New List(Of String)
            Dim lstDataCoc As New List(Of BlockReference)
            'chọn kiểu cọc cần đánh số
            Dim dxf(0) As TypedValue
            ' Group code 0 with INSERT limits the selection to block references, which is why the
            ' casts to BlockReference below succeed.
            dxf.SetValue(New TypedValue(0, "INSERT"), 0)
            Dim flt As New SelectionFilter(dxf)
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & "Chọn các mẫu block cọc: "
            Dim psr As PromptSelectionResult = ed.GetSelection(pso, flt)
            If Not psr.Status = PromptStatus.OK Then
                Exit Sub
            End If
            Dim ids As ObjectId() = psr.Value.GetObjectIds()
            If ids.Count = 0 Then
                Exit Sub
            End If

            Dim typeCoc As New List(Of String)
            ' Only the block names are kept. A plan block counts as a pile when its Name equals
            ' any sample's name, and duplicate names in the list change nothing.
            For Each id As ObjectId In ids
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim br As BlockReference = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    If br IsNot Nothing Then
                        typeCoc.Add(br.Name)
                    End If
                    tr.Commit()
                End Using
            Next
            'Thực hiện Ghi số bằng cách chọn lần lượt
            If sortOption = 0 Then
                'Chọn các block cọc và đánh
                Do While True
                    ' Each pass asks for another selection. Enter or Esc gives a non-OK status and
                    ' ends the loop, while an empty selection is skipped and the prompt repeats.
                    Dim dxfc(0) As TypedValue
                    dxfc.SetValue(New TypedValue(0, "INSERT"), 0)
                    Dim fltc As New SelectionFilter(dxfc)
                    Dim psoc As New PromptSelectionOptions()
                    psoc.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                    Dim psrc As PromptSelectionResult = ed.GetSelection(psoc, fltc)
                    If Not psrc.Status = PromptStatus.OK Then
                        Exit Do
                    Else
                        Dim idsc As ObjectId() = psrc.Value.GetObjectIds()
                        If idsc.Count = 0 Then
                        Else
                            'thu thập data blockreference
                            Dim dataBR As New List(Of BlockReference)
                            Using tr As Transaction = db.TransactionManager.StartTransaction()
                                For Each id As ObjectId In idsc
                                    Dim db1 As BlockReference = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                                    If db1 IsNot Nothing Then
                                        If typeCoc.Contains(db1.Name) Then
                                            dataBR.Add(db1)
                                        End If
                                    End If
                                Next

                                tr.Commit()
                            End Using
                            'thực hiện đánh số
                            dataBR = dataBR.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList()
                            Dim iii As Integer = sttStart
                            For Each kq As BlockReference In dataBR
                                Dim stt As String
                                stt = CStr(iii)
                                ' Numbers below 10 get a leading zero: with start 8, prefix P and
                                ' an empty suffix, the labels are P08, P09, P10.
                                If iii < 10 Then
                                    stt = strPrefix & "0" & CStr(iii) & strSuffix
                                Else
                                    stt = strPrefix & CStr(iii) & strSuffix
                                End If
                                lstSTTCoc.Add(stt)
                                AddLText_stt_coc(kq.Position.X + delx, kq.Position.Y + dely, stt, txtSize, "")
                                iii = iii + 1
                                ' Blocks are appended in labelling order, so each index in
                                ' lstDataCoc matches the same index in lstSTTCoc, which the table
                                ' rows rely on.
                                lstDataCoc.Add(kq)
                            Next
                            ' This carries numbering into the next round: 3 blocks labelled from 8
                            ' make the next round start at 11.
                            sttStart = sttStart + dataBR.Count
                        End If
                    End If
                Loop
            ElseIf sortOption = 1 Then
                'Chọn các block cọc và đánh
                Do While True
                    Dim dxfc(0) As TypedValue
                    dxfc.SetValue(New TypedValue(0, "INSERT"), 0)
                    Dim fltc As New SelectionFilter(dxfc)
                    Dim psoc As New PromptSelectionOptions()
                    psoc.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                    Dim psrc As PromptSelectionResult = ed.GetSelection(psoc, fltc)
                    If Not psrc.Status = PromptStatus.OK Then
                        Exit Do
                    Else
                        Dim idsc As ObjectId() = psrc.Value.GetObjectIds()
                        If idsc.Count = 0 Then
                        Else
                            'thu thập data blockreference
                            Dim dataBR As New List(Of BlockReference)
                            Using tr As Transaction = db.TransactionManager.StartTransaction()
                                For Each id As ObjectId In idsc
                                    Dim db1 As BlockReference = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                                    If db1 IsNot Nothing Then
                                        If typeCoc.Contains(db1.Name) Then
                                            dataBR.Add(db1)
                                        End If
                                    End If
                                Next

                                tr.Commit()
                            End Using
                            'thực hiện đánh số
                            dataBR = dataBR.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList()
                            Dim iii As Integer = sttStart
                            For Each kq As BlockReference In dataBR
                                Dim stt As String
                                stt = CStr(iii)
                                If iii < 10 Then
                                    stt = strPrefix & "0" & CStr(iii) & strSuffix
                                Else
                                    stt = strPrefix & CStr(iii) & strSuffix
                                End If
                                lstSTTCoc.Add(stt)
                                AddLText_stt_coc(kq.Position.X + delx, kq.Position.Y + dely, stt, txtSize, "")
                                iii = iii + 1
                                lstDataCoc.Add(kq)
                            Next
                            sttStart = sttStart + dataBR.Count
                        End If
                    End If
                Loop
            Else
                Dim dxfc(0) As TypedValue
                dxfc.SetValue(New TypedValue(0, "INSERT"), 0)
                Dim fltc As New SelectionFilter(dxfc)
                Dim psoc As New PromptSelectionOptions()
                psoc.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                ' Modes 2 to 5 and the fallback take one selection only. Cancelling or picking
                ' nothing ends the handler before any label is placed.
                Dim psrc As PromptSelectionResult = ed.GetSelection(psoc, fltc)
                If Not psrc.Status = PromptStatus.OK Then
                    Exit Sub
                Else
                    Dim idsc As ObjectId() = psrc.Value.GetObjectIds()
                    If idsc.Count = 0 Then
                        Exit Sub
                    Else
                        'thu thập data blockreference
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            For Each id As ObjectId In idsc
                                Dim db1 As BlockReference = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                                If db1 IsNot Nothing Then
                                    If typeCoc.Contains(db1.Name) Then
                                        lstDataCoc.Add(db1)
                                    End If
                                End If
                            Next
                            tr.Commit()
                        End Using

                    End If

                End If
                'thực hiện đánh số
                Select Case sortOption
                    ' Cases 2 and 3 apply the orders of modes 0 and 1 to the whole selection. Case
                    ' 4 sorts by Y descending only and case 5 by Y ascending only, keeping
                    ' selection order for equal Y. Any other index leaves the list unsorted.
                    Case 2
                        lstDataCoc = lstDataCoc.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList()
                    Case 3
                        lstDataCoc = lstDataCoc.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList()
                    Case 4
                        lstDataCoc = lstDataCoc.OrderByDescending(Function(c) c.Position.Y).ToList()
                    Case 5
                        lstDataCoc = lstDataCoc.OrderBy(Function(t) t.Position.Y).ToList()
                End Select
                ' The list is already sorted before labelling, so lstSTTCoc is built in the same
                ' order as lstDataCoc.
                Dim ii As Integer = sttStart
                For Each kq As BlockReference In lstDataCoc
                    Dim stt As String
                    stt = CStr(ii)
                    If ii < 10 Then
                        stt = strPrefix & "0" & CStr(ii) & strSuffix
                    Else
                        stt = strPrefix & CStr(ii) & strSuffix
                    End If
                    lstSTTCoc.Add(stt)
                    AddLText_stt_coc(kq.Position.X + delx, kq.Position.Y + dely, stt, txtSize, "")
                    ii = ii + 1
                Next
            End If

            Dim ppo As PromptPointResult
            ppo = ed.GetPoint(vbLf & "Chọn điểm đặt bảng thống kê cọc:")
            ' Cancelling the point prompt still commits, so the labels already placed are kept and
            ' only the table is skipped.
            If Not ppo.Status = PromptStatus.OK Then
                trOuter.Commit()
                Exit Sub
            End If

            Dim ptBanVe As Point3d = ppo.Value
            Dim delf_X As Double = ptBanVe.X
            Dim delf_Y As Double = ptBanVe.Y
            AddTitle_stt_coc(delf_X, delf_Y)
            ' Columns sit at 0, 10, 30, 50 and 70 units times SYS_Scale from the picked point.
            ' Vertical lines run down one header row plus one row per label, so 3 labels with a
            ' row height of 8 and scale 2 span 4*8*2 = 64 units.
            AddLine_stt_coc(delf_X, delf_Y, delf_X + 70 * SYS_Scale, delf_Y, SYS_Line_Layer)
            AddLine_stt_coc(delf_X, delf_Y, delf_X, delf_Y - SYS_Row_Heigth * (lstSTTCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)

            AddLine_stt_coc(delf_X + 10 * SYS_Scale, delf_Y, delf_X + 10 * SYS_Scale, delf_Y - SYS_Row_Heigth * (lstSTTCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(delf_X + 30 * SYS_Scale, delf_Y, delf_X + 30 * SYS_Scale, delf_Y - SYS_Row_Heigth * (lstSTTCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(delf_X + 50 * SYS_Scale, delf_Y, delf_X + 50 * SYS_Scale, delf_Y - SYS_Row_Heigth * (lstSTTCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(delf_X + 70 * SYS_Scale, delf_Y, delf_X + 70 * SYS_Scale, delf_Y - SYS_Row_Heigth * (lstSTTCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)
            For tt_bang As Integer = 0 To lstSTTCoc.Count - 1
                ' Row k, counted from 1, ends k row heights below the top. The line drawn here
                ' closes the header or the previous row above it.
                AddLine_stt_coc(delf_X, delf_Y - SYS_Row_Heigth * (tt_bang + 1) * SYS_Scale, delf_X + 70 * SYS_Scale, delf_Y - SYS_Row_Heigth * (tt_bang + 1) * SYS_Scale, SYS_Line_Layer)
                ' Each row gets its 1-based index, the label, and the insertion point divided by
                ' 1000 and rounded to 4 decimals, so X 12345.67 becomes 12.3457.
                AddRow_stt_coc(delf_X, delf_Y - SYS_Row_Heigth * (tt_bang + 1) * SYS_Scale, tt_bang + 1, lstSTTCoc(tt_bang), Math.Round(lstDataCoc(tt_bang).Position.X / 1000, 4), Math.Round(lstDataCoc(tt_bang).Position.Y / 1000, 4))
            Next
            ' This bottom line closes the last row. It lines up with the vertical lines because
            ' both lists always hold the same count.
            AddLine_stt_coc(delf_X, delf_Y - SYS_Row_Heigth * (lstDataCoc.Count + 1) * SYS_Scale, delf_X + 70 * SYS_Scale, delf_Y - SYS_Row_Heigth * (lstDataCoc.Count + 1) * SYS_Scale, SYS_Line_Layer)

            ' Only this commit, or the one after a cancelled point prompt, keeps the work done
            ' under trOuter.
            trOuter.Commit()
        End Using
        End Using


    End Sub


    Private Sub frm_stt_coc_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Settings are restored when the form opens, pairing with the save done on closing.
        Call RestoreFormSetting(Me)
    End Sub

    Private Sub frm_stt_coc_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' STT_COC is the key the settings are saved under each time the form closes.
        Dim strK As String = "STT_COC"
        Call SaveFormSertting(Me, strK)
    End Sub
End Class
