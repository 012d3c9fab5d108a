' Numbers pile blocks in an AutoCAD drawing and builds a coordinate table for them. The
' DSC1_VALLAVAN command opens this form modeless, and the select button copies the form's inputs
' into sys_STT_COC, closes the form and queues THONGKETOADO_VALLAVAN, which reads those values
' back. That command first asks for sample blocks whose names decide which inserts count as piles.
' It then collects piles either in repeated batches numbered one after another or in one selection
' with an optional sort, and places a label offset from each pile. Finally it asks for a point and
' draws a grid table with one row per label; the form also saves and restores its settings and
' starts copy and dimension tools.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Curs
Imports System.Windows.Forms
Imports vallavan.mdl_so_ttbv

Public Class frm_stt_coc

    ''' <summary>
    ''' Entry command: each run builds a fresh form and shows it modeless, so the drawing stays
    ''' usable while it is open.
    ''' </summary>
    <CommandMethod("DSC1_VALLAVAN")>
    Public Sub DanhSoCoc()
        Dim mfrm As frm_stt_coc
        mfrm = New frm_stt_coc()
        mfrm.Show()
    End Sub
    ''' <summary>
    ''' Gathers the inputs and hands off to the numbering command; the work itself happens in
    ''' ThOngKeToaDoCoc after this handler returns.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Khoi_Tao_vallavan()

        ' A modeless form runs outside the command context, so the document must be locked before
        ' it is touched from here.
        Using EDs.DOC().LockDocument
            Me.Hide()

            ' The queued command runs later as a separate invocation, so it cannot read this
            ' form's controls; values travel through sys_STT_COC instead. They are raw control
            ' text and are converted to numbers implicitly by the command, so a non-numeric entry
            ' throws at that conversion.
            sys_STT_COC.txtHeight = txtHeight.Text
            sys_STT_COC.txtDeltaX = txtDeltaX.Text
            sys_STT_COC.txtDeltaY = txtDeltaY.Text
            sys_STT_COC.cob_lam_tron = cob_lam_tron.Text
            sys_STT_COC.txtPrefix = txtPrefix.Text
            sys_STT_COC.txtSuffix = txtSuffix.Text
            sys_STT_COC.txtNumStart = txtNumStart.Text
            sys_STT_COC.cbxSortOption = cbxSortOption.SelectedIndex
            Dim curDwg As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The trailing space acts as Enter, so the command starts as soon as AutoCAD is idle
            ' rather than waiting at the command line.
            curDwg.SendStringToExecute("THONGKETOADO_VALLAVAN ", True, False, False)
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
            Close()
        End Using

    End Sub
    <CommandMethod("THONGKETOADO_VALLAVAN")>
    Public Sub ThOngKeToaDoCoc()
        ' Gives focus back to the main window before any prompt, so the selection prompts below
        ' receive the user's input.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using doc.LockDocument
            ' trPile stays open for the whole command so the BlockReference objects kept in lstbon
            ' remain readable until the table rows are built.
            Using trPile As Transaction = db.TransactionManager.StartOpenCloseTransaction()
            'Gán tham số
            Dim HgtH As Double = sys_STT_COC.txtHeight
            Dim DeTaX As Double = sys_STT_COC.txtDeltaX
            Dim DeTaY As Double = sys_STT_COC.txtDeltaY
            Dim Lam_Tron As Integer = sys_STT_COC.cob_lam_tron
            Dim Prefix As String = sys_STT_COC.txtPrefix
            Dim Suffix As String = sys_STT_COC.txtSuffix
            Dim So_Bat_Dau As Integer = sys_STT_COC.txtNumStart
            Dim iSortOption As Integer = sys_STT_COC.cbxSortOption

            ' Drawing scale follows the label height with 2.5 as the base; for example a height of
            ' 250 gives a scale of 100 for every table width and row height below.
            SYS_Scale = HgtH / 2.5
            SYS_Text_Heigth = HgtH

            ' lstTg and lstbon are filled in step, one label and one block at a time, so index i
            ' in both refers to the same pile; the table loop depends on that.
            Dim lstTg As New List(Of String)
            Dim lstbon As New List(Of BlockReference)

            ' Only block inserts pass this filter; this first selection serves only to collect the
            ' block names that define a pile.
            Dim filterList As TypedValue() = {New TypedValue(DxfCode.Start, "INSERT")}
            Dim filter As New SelectionFilter(filterList)
            Dim opt1 As New PromptSelectionOptions()
            opt1.MessageForAdding = vbLf & "Chọn các mẫu block cọc: "
            Dim selresultx As PromptSelectionResult = ed.GetSelection(opt1, filter)

            ' Do nothing if selection is unsuccessful
            If selresultx.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            Dim SScx As SelectionSet = selresultx.Value
            Dim IdArrayx As ObjectId() = SScx.GetObjectIds()
            If IdArrayx.Count = 0 Then Exit Sub

            ' Duplicate names may appear; Contains below still matches them, so duplicates do no
            ' harm.
            Dim t_bl_coc As New List(Of String)

            For Each HMcoc As ObjectId In IdArrayx
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ' Lấy tên block
                    Dim blRefCoc As BlockReference = tr.GetObject(HMcoc, OpenMode.ForRead)
                    If Not blRefCoc Is Nothing Then
                        t_bl_coc.Add(blRefCoc.Name)
                    End If

                    ' Đóng transaction
                    tr.Commit()
                End Using
            Next

            ' Options 0 and 1 keep prompting for batches until the prompt is cancelled or ends
            ' without OK; numbering carries on across batches.
            If iSortOption = 0 Then
                While True
                    Dim filterListx As TypedValue() = {New TypedValue(DxfCode.Start, "INSERT")}
                    Dim filterx As New SelectionFilter(filterListx)
                    Dim opt As New PromptSelectionOptions()
                    opt.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                    Dim selresult As PromptSelectionResult = ed.GetSelection(opt, filterx)

                    ' Do nothing if selection is unsuccessful
                    If selresult.Status <> PromptStatus.OK Then
                        Exit While
                    End If
                    Dim SScoc As SelectionSet = selresult.Value
                    Dim IdArray As ObjectId() = SScoc.GetObjectIds()
                    ' An empty selection just prompts again rather than ending the loop.
                    If IdArray.Count = 0 Then
                        Continue While
                    End If
                    Dim lstbl As New List(Of BlockReference)
                        For Each objId As ObjectId In IdArray
                            ' Lấy đối tượng block
                            Dim blRef As BlockReference = trPile.GetObject(objId, OpenMode.ForRead)
                            If Not blRef Is Nothing Then
                                ' Inserts whose block name was not among the samples are skipped,
                                ' so a broad window selection only picks up piles.
                                If t_bl_coc.Contains(blRef.Name) Then
                                    lstbl.Add(blRef)
                                End If
                            End If
                        Next
                    lstbl = lstbl.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList()
                    Dim num As Integer = So_Bat_Dau
                    For Each bbb In lstbl
                        '' Đánh số
                        'add text vao block
                        Dim Txt_Coc As String = num
                        ' Single-digit numbers get a leading zero; with prefix "P" and an empty
                        ' suffix, 7 becomes "P07" and 12 becomes "P12".
                        If num < 10 Then
                            Txt_Coc = Prefix & "0" & num & Suffix
                        Else
                            Txt_Coc = Prefix & num & Suffix
                        End If
                        lstTg.Add(Txt_Coc)
                        AddLText_stt_coc(bbb.Position.X + DeTaX, bbb.Position.Y + DeTaY, Txt_Coc, HgtH, "")
                        num = num + 1
                        lstbon.Add(bbb)

                    Next
                    ' Moves the start past this batch; starting at 1 with five piles, the next
                    ' batch begins at 6.
                    So_Bat_Dau = So_Bat_Dau + lstbl.Count
                End While
            ElseIf iSortOption = 1 Then
                While True
                    Dim filterListx As TypedValue() = {New TypedValue(DxfCode.Start, "INSERT")}
                    Dim filterx As New SelectionFilter(filterListx)
                    Dim opt As New PromptSelectionOptions()
                    opt.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                    Dim selresult As PromptSelectionResult = ed.GetSelection(opt, filterx)

                    ' Do nothing if selection is unsuccessful
                    If selresult.Status <> PromptStatus.OK Then
                        Exit While
                    End If
                    Dim SScoc As SelectionSet = selresult.Value
                    Dim IdArray As ObjectId() = SScoc.GetObjectIds()
                    If IdArray.Count = 0 Then
                        Continue While
                    End If
                    Dim lstbl As New List(Of BlockReference)
                        For Each objId As ObjectId In IdArray
                            ' Lấy đối tượng block
                            Dim blRef As BlockReference = trPile.GetObject(objId, OpenMode.ForRead)
                            If Not blRef Is Nothing Then
                                If t_bl_coc.Contains(blRef.Name) Then
                                    lstbl.Add(blRef)
                                End If
                            End If
                        Next
                    lstbl = lstbl.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList()
                    Dim num As Integer = So_Bat_Dau
                    For Each bbb In lstbl
                        '' Đánh số
                        'add text vao block
                        Dim Txt_Coc As String = num
                        If num < 10 Then
                            Txt_Coc = Prefix & "0" & num & Suffix
                        Else
                            Txt_Coc = Prefix & num & Suffix
                        End If
                        lstTg.Add(Txt_Coc)
                        AddLText_stt_coc(bbb.Position.X + DeTaX, bbb.Position.Y + DeTaY, Txt_Coc, HgtH, "")
                        num = num + 1
                        lstbon.Add(bbb)

                    Next
                    So_Bat_Dau = So_Bat_Dau + lstbl.Count
                End While
            Else

                Dim filterListx As TypedValue() = {New TypedValue(DxfCode.Start, "INSERT")}
                Dim filterx As New SelectionFilter(filterListx)
                Dim opt As New PromptSelectionOptions()
                opt.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                Dim selresult As PromptSelectionResult = ed.GetSelection(opt, filterx)

                ' Do nothing if selection is unsuccessful
                If selresult.Status <> PromptStatus.OK Then
                    Exit Sub
                End If
                Dim SScoc As SelectionSet = selresult.Value
                Dim IdArray As ObjectId() = SScoc.GetObjectIds()
                If IdArray.Count = 0 Then
                    Exit Sub
                End If

                    For Each objId As ObjectId In IdArray
                        ' Lấy đối tượng block
                        Dim blRef As BlockReference = trPile.GetObject(objId, OpenMode.ForRead)
                        If Not blRef Is Nothing Then
                            If t_bl_coc.Contains(blRef.Name) Then
                                lstbon.Add(blRef)
                            End If
                        End If
                    Next

                ' Options 0 and 1 have their own branches above, so these two empty cases are
                ' never reached from this branch.
                If iSortOption = 0 Then
                ElseIf iSortOption = 1 Then
                ElseIf iSortOption = 2 Then
                    lstbon = lstbon.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList()
                ElseIf iSortOption = 3 Then
                    lstbon = lstbon.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList()
                ElseIf iSortOption = 4 Then
                    ' Top to bottom by Y; OrderBy is stable, so piles on the same Y keep their
                    ' selection order.
                    lstbon = lstbon.OrderByDescending(Function(c) c.Position.Y).ToList()
                ElseIf iSortOption = 5 Then
                    lstbon = lstbon.OrderBy(Function(t) t.Position.Y).ToList()
                End If
                ' Sorting happens before numbering here, so lstbon already matches the order in
                ' which labels are added to lstTg.
                Dim num As Integer = So_Bat_Dau

                For Each b In lstbon
                    ' Đánh số
                    'add text vao block
                    Dim Txt_Coc As String = num
                    If num < 10 Then
                        Txt_Coc = Prefix & "0" & num & Suffix
                    Else
                        Txt_Coc = Prefix & num & Suffix
                    End If
                    lstTg.Add(Txt_Coc)
                    AddLText_stt_coc(b.Position.X + DeTaX, b.Position.Y + DeTaY, Txt_Coc, HgtH, "")
                    num = num + 1
                Next

            End If
            ' Cancelling here leaves the labels already placed but draws no table.
            Dim ppr As PromptPointResult
            ppr = ed.GetPoint(vbLf & "Chọn điểm đặt bảng thống kê cọc:")
            If ppr.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            Dim PickPnt As Point3d = ppr.Value

            Dim Pnt_X As Double = PickPnt.X
            Dim Pnt_Y As Double = PickPnt.Y
            AddTitle_stt_coc(Pnt_X, Pnt_Y)
            ' VB identifiers ignore case, so sys_scale is the SYS_Scale set from the label height;
            ' the table is 70 units wide at that scale.
            AddLine_stt_coc(Pnt_X, Pnt_Y, Pnt_X + 70 * sys_scale, Pnt_Y, SYS_Line_Layer)
            ' The table spans one header band plus one band per label; with 10 labels the
            ' verticals run 11 row heights down.
            AddLine_stt_coc(Pnt_X, Pnt_Y, Pnt_X, Pnt_Y - SYS_Row_Heigth * (lstTg.Count + 1) * sys_scale, SYS_Line_Layer)
            'Đường số TT
            AddLine_stt_coc(Pnt_X + 10 * sys_scale, Pnt_Y, Pnt_X + 10 * sys_scale, Pnt_Y - SYS_Row_Heigth * (lstTg.Count + 1) * sys_scale, SYS_Line_Layer)
            'Đường Tên cọc
            AddLine_stt_coc(Pnt_X + 30 * sys_scale, Pnt_Y, Pnt_X + 30 * sys_scale, Pnt_Y - SYS_Row_Heigth * (lstTg.Count + 1) * sys_scale, SYS_Line_Layer)
            'Đường X
            AddLine_stt_coc(Pnt_X + 50 * sys_scale, Pnt_Y, Pnt_X + 50 * sys_scale, Pnt_Y - SYS_Row_Heigth * (lstTg.Count + 1) * sys_scale, SYS_Line_Layer)
            'Đường Y
            AddLine_stt_coc(Pnt_X + 70 * sys_scale, Pnt_Y, Pnt_X + 70 * sys_scale, Pnt_Y - SYS_Row_Heigth * (lstTg.Count + 1) * sys_scale, SYS_Line_Layer)
            ' Each pass draws the line under the previous band and passes the same Y, the 1-based
            ' row number, the label and the pile coordinates to AddRow_stt_coc.
            For count As Integer = 0 To lstTg.Count - 1
                AddLine_stt_coc(Pnt_X, Pnt_Y - SYS_Row_Heigth * (count + 1) * sys_scale, Pnt_X + 70 * sys_scale, Pnt_Y - SYS_Row_Heigth * (count + 1) * sys_scale, SYS_Line_Layer)
                ' Math.Round rounds the coordinates to Lam_Tron decimal places using banker's
                ' rounding; with Lam_Tron 2, 1234.5678 becomes 1234.57. Dividing by 1 leaves the
                ' value unchanged, and a negative Lam_Tron or one above 15 makes Math.Round throw.
                AddRow_stt_coc(Pnt_X, Pnt_Y - SYS_Row_Heigth * (count + 1) * sys_scale, count + 1, lstTg(count), Math.Round(lstbon(count).Position.X / 1, Lam_Tron), Math.Round(lstbon(count).Position.Y / 1, Lam_Tron))
            Next
            ' Closes the table with the bottom line, n + 1 row heights below the top for n piles.
            AddLine_stt_coc(Pnt_X, Pnt_Y - SYS_Row_Heigth * (lstbon.Count + 1) * sys_scale, Pnt_X + 70 * sys_scale, Pnt_Y - SYS_Row_Heigth * (lstbon.Count + 1) * sys_scale, SYS_Line_Layer)
            End Using


        End Using

    End Sub

    ''' <summary>
    ''' Restores the previous inputs before anything reads the controls.
    ''' </summary>
    Private Sub frm_stt_coc_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Call RestoreFormSetting(Me)
        Khoi_Tao_vallavan()
    End Sub

    Private Sub frm_stt_coc_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' This key groups the saved settings for this form.
        Dim frmName As String = "STT_COC"


        Call SaveFormSertting(Me, frmName)

    End Sub

    ''' <summary>
    ''' Hides the form while the copy tool prompts in the drawing, then closes it.
    ''' </summary>
    Private Sub btnCopyMBCoc_Click(sender As Object, e As EventArgs) Handles btnCopyMBCoc.Click
        Me.Hide()
        Mat_Bang_Dam.CopyMatBangCocs.Copy()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Builds a dimension style scaled by the same height over 2.5 rule used for the table, then
    ''' runs the dimension command with the height.
    ''' </summary>
    Private Sub bDimCoc_Click(sender As Object, e As EventArgs) Handles bDimCoc.Click
        ' The lock is needed because this handler runs from the modeless form, outside any
        ' command.
        Using Curs.Document.LockDocument
            Dim DHChuCoc As Double = ToDouble(Me.txtHeight.Text, 100)
            Dim SchuCoc As Double = DHChuCoc / 2.5
            Khoi_Tao_Dim_Style(SchuCoc)

            Call Mat_Bang_Dam.MyCommands.cmd_dimcot_vb(DHChuCoc)

        End Using
    End Sub

End Class
