Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Modeless form that collects the numbering settings. It passes them to THONGKETOADO_SXCAD only
''' through sys_STT_COC, because that command runs later and never reads the form.
''' </summary>
Public Class frm_stt_coc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Show keeps the form modeless, so its handlers run outside any command and must lock the
    ''' document themselves.
    ''' </summary>
    <CommandMethod("DSC1_SXCAD")>
    Public Sub DanhSoCoc()
        Dim frm As New frm_stt_coc()
        frm.Show()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        ' THIẾT LẬP CÁC BIẾN SYSTEM SXCAD
        Khoi_Tao_sxcad()
        'KHÓA VÀ RA LỆNH
        Using lock As DocumentLock = EDs.DOC().LockDocument()
            Me.Hide()
            ' Every setting must be copied into sys_STT_COC before the command is queued, because
            ' the command reads only these copies.
            sys_STT_COC.txtHeight = Me.txtHeight.Text
            sys_STT_COC.txtDeltaX = Me.txtDeltaX.Text
            sys_STT_COC.txtDeltaY = Me.txtDeltaY.Text
            sys_STT_COC.cob_lam_tron = Val(Me.cob_lam_tron.Text)
            sys_STT_COC.txtPrefix = Me.txtPrefix.Text
            sys_STT_COC.txtSuffix = Me.txtSuffix.Text
            sys_STT_COC.txtNumStart = Me.txtNumStart.Text

            ' SelectedIndex is -1 when nothing is chosen. The command then takes the last branch,
            ' no case matches, and selection order is kept.
            sys_STT_COC.cbxSortOption = Me.cbxSortOption.SelectedIndex
            ' SendStringToExecute only queues the command; it runs after this handler returns and
            ' the form has closed. The trailing space acts as Enter.
            acadApp.DocumentManager.MdiActiveDocument.SendStringToExecute("THONGKETOADO_SXCAD ", True, False, False) 'Gọi lệnh vẽ bảng thống kê tọa độ
            acadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
            Me.Close()
        End Using
    End Sub

    ''' <summary>
    ''' First the user picks sample blocks, whose names act as a filter. Then plan blocks are
    ''' picked, labelled in sorted order and listed in the coordinate table.
    ''' </summary>
    <CommandMethod("THONGKETOADO_SXCAD")>
    Public Sub ThOngKeToaDoCoc()
        ' Moves focus to the main window so the selection prompts below reach the drawing.
        SetFocus(acadApp.MainWindow.Handle)
        ' Lấy document và database hiện tại
        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        'LOCK HỆ THỐNG
        Using lock As DocumentLock = doc.LockDocument()
        Using trOuter As Transaction = db.TransactionManager.StartTransaction()

            'GAN CÁC BIẾN
            Dim textHeight As Double = sys_STT_COC.txtHeight
            Dim deltaX As Double = sys_STT_COC.txtDeltaX
            Dim deltaY As Double = sys_STT_COC.txtDeltaY
            Dim cob_lam_tron As Integer = Math.Min(Math.Max(sys_STT_COC.cob_lam_tron, 0), 15)
            Dim prefix As String = sys_STT_COC.txtPrefix
            Dim suffix As String = sys_STT_COC.txtSuffix
            Dim numStart As Integer = sys_STT_COC.txtNumStart
            Dim sortOption As Integer = sys_STT_COC.cbxSortOption
            ' The table is laid out for text height 2.5 at scale 1. For example, a text height of
            ' 100 gives SYS_Scale 40.
            SYS_Scale = textHeight / 2.5
            SYS_Text_Heigth = textHeight

            Dim listNumber As List(Of String) = New List(Of String)
            Dim listSP As List(Of BlockReference) = New List(Of BlockReference)


            ' Bước 1: Chọn các block cọc sẽ đánh số
            Dim filterlist123() As TypedValue = New TypedValue(0) {New TypedValue(DxfCode.Start, "INSERT")}
            Dim filter123 As SelectionFilter = New SelectionFilter(filterlist123)
            Dim opts123 As PromptSelectionOptions = New PromptSelectionOptions()
            opts123.MessageForAdding = vbLf & "Chọn các mẫu block cọc: "
            Dim res123 As PromptSelectionResult = ed.GetSelection(opts123, filter123)
            If res123.Status <> PromptStatus.OK Then Return
            Dim ssobjs123() As ObjectId = res123.Value.GetObjectIds()
            If ssobjs123.Count = 0 Then Return

            '===============
            Dim listBlockName As List(Of String) = New List(Of String)

            For Each id In ssobjs123
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    ' Thêm block đã chọn
                    Dim block As BlockReference = TryCast(trans.GetObject(id, OpenMode.ForRead), BlockReference)
                    ' Only the block names are kept. Picking the same block twice just adds a
                    ' duplicate name.
                    If Not block Is Nothing Then
                        listBlockName.Add(block.Name) 'Tên Blocklist
                    End If
                    trans.Commit()
                End Using
            Next

            'Khi vẽ từ dưới lên trên, từ trái qua phải **************************************
            If sortOption = 0 Then '
                '
Apply_SortOption_0_Again:  ' Tên nhãn
                ' Bước 1: Chọn các block cọc sẽ đánh số
                Dim filterlist As TypedValue() = New TypedValue(0) {New TypedValue(DxfCode.Start, "INSERT")}
                Dim filter As SelectionFilter = New SelectionFilter(filterlist)
                Dim opts As PromptSelectionOptions = New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                Dim res As PromptSelectionResult = ed.GetSelection(opts, filter)
                ' Any non-OK result, including Esc or Enter, ends the picking loop and goes on to
                ' draw the table.
                If res.Status <> PromptStatus.OK Then GoTo Ve_Bang_Thong_Ke
                Dim ssobjs() As ObjectId = res.Value.GetObjectIds()
                ' An empty selection prompts again instead of ending.
                If ssobjs.Count = 0 Then GoTo Apply_SortOption_0_Again

                ' Bước 3: Thực hiện đánh số theo thứ tự Dưới - trên - Trái - phải
                Dim listTemp As List(Of BlockReference) = New List(Of BlockReference)

                Using trans As Transaction = db.TransactionManager.StartTransaction()

                    For Each id In ssobjs
                        ' Lấy block từ ID
                        Dim block As BlockReference = TryCast(trans.GetObject(id, OpenMode.ForRead), BlockReference)
                        ' Thêm block đã chọn
                        If Not block Is Nothing AndAlso listBlockName.Contains(block.Name) Then
                            ' Blocks whose name matches no sample are skipped and take no number.
                            listTemp.Add(block)
                        End If
                    Next
                    trans.Commit()
                End Using

                ' Sắp xếp các block theo tọa độ (Y giảm dần, sau đó sắp lại theo X tăng dần)
                listTemp = listTemp.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList

                ' The second OrderBy re-sorts the whole list by X. Descending Y only orders blocks
                ' with exactly equal X.
                Dim number As Integer = numStart
                ' Đặt số thứ tự cho từng block
                For Each blk In listTemp
                    Dim sttText As String = CStr(number) ' Số thứ tự hiện tại
                    ' Numbers below 10 get a leading zero. With prefix "C-", 7 becomes "C-07" and
                    ' 12 becomes "C-12".
                    If number < 10 Then
                        sttText = prefix & "0" & CStr(number) & suffix
                    Else
                        sttText = prefix & CStr(number) & suffix
                    End If

                    ' listNumber and listSP must grow together and in the same order, because the
                    ' table reads both by the same row index.
                    listNumber.Add(sttText)

                    AddLText_stt_coc(blk.Position.X + deltaX, blk.Position.Y + deltaY, sttText, textHeight, "")

                    number += 1 ' Tăng số thứ tự
                    listSP.Add(blk)
                Next
                'THỐNG KÊ TỌA ĐỘ
                numStart = numStart + listTemp.Count
                ' Each pass continues the count. Start 1 with 5 blocks picked makes the next pass
                ' start at 6.
                GoTo Apply_SortOption_0_Again 'Tên nhãn

            ElseIf sortOption = 1 Then

                'Khi vẽ từ dưới trên, từ phải qua trái  SortOption = 1 *******************************
Apply_SortOption_1_Again:  ' Tên nhãn

                ' Bước 1: Chọn các block cọc sẽ đánh số
                Dim filterlist As TypedValue() = New TypedValue(0) {New TypedValue(DxfCode.Start, "INSERT")}
                Dim filter As SelectionFilter = New SelectionFilter(filterlist)
                Dim opts As PromptSelectionOptions = New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                Dim res As PromptSelectionResult = ed.GetSelection(opts, filter)
                If res.Status <> PromptStatus.OK Then GoTo Ve_Bang_Thong_Ke
                Dim ssobjs() As ObjectId = res.Value.GetObjectIds()
                If ssobjs.Count = 0 Then GoTo Apply_SortOption_1_Again

                ' Bước 3: Thực hiện đánh số theo thứ tự Dưới - trên - Trái - phải
                Dim listTemp As List(Of BlockReference) = New List(Of BlockReference)

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    For Each id In ssobjs
                        ' Lấy block từ ID
                        Dim block As BlockReference = TryCast(trans.GetObject(id, OpenMode.ForRead), BlockReference)
                        ' Thêm block đã chọn
                        If Not block Is Nothing AndAlso listBlockName.Contains(block.Name) Then
                            listTemp.Add(block)
                        End If
                    Next
                    trans.Commit()
                End Using

                ' Sắp xếp các block theo tọa độ (X tăng dần, sau đó sắp lại theo Y giảm dần)
                listTemp = listTemp.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList

                ' The final sort is by Y descending. X ascending only orders blocks with exactly
                ' equal Y.
                Dim number As Integer = numStart
                ' Đặt số thứ tự cho từng block
                For Each blk In listTemp
                    Dim sttText As String = CStr(number) ' Số thứ tự hiện tại
                    If number < 10 Then
                        sttText = prefix & "0" & CStr(number) & suffix
                    Else
                        sttText = prefix & CStr(number) & suffix
                    End If

                    listNumber.Add(sttText)

                    AddLText_stt_coc(blk.Position.X + deltaX, blk.Position.Y + deltaY, sttText, textHeight, "")

                    number += 1 ' Tăng số thứ tự
                    listSP.Add(blk)
                Next
                'THỐNG KÊ TỌA ĐỘ
                numStart = numStart + listTemp.Count
                GoTo Apply_SortOption_1_Again 'Tên nhãn

            Else

                '==================
                '==================  SortOption = 2 | Chọn cọc theo block ******************************

                ' Bước 1: Chọn các block cọc sẽ đánh số
                Dim filterlist2 As TypedValue() = New TypedValue(0) {New TypedValue(DxfCode.Start, "INSERT")}
                Dim filter2 As SelectionFilter = New SelectionFilter(filterlist2)
                Dim opts2 As PromptSelectionOptions = New PromptSelectionOptions()
                opts2.MessageForAdding = vbLf & "Chọn các block cọc trên mặt bằng: "
                Dim res2 As PromptSelectionResult = ed.GetSelection(opts2, filter2)
                ' In this branch a cancelled selection ends the command with no table, unlike
                ' options 0 and 1.
                If res2.Status <> PromptStatus.OK Then Exit Sub
                Dim ssobjs2() As ObjectId = res2.Value.GetObjectIds()
                If ssobjs2.Count = 0 Then Exit Sub
                ' Bước 3: Thực hiện đánh số theo thứ tự Dưới - trên - Trái - phải
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    For Each id In ssobjs2
                        ' Lấy block từ ID
                        Dim block As BlockReference = TryCast(trans.GetObject(id, OpenMode.ForRead), BlockReference)
                        ' Thêm block đã chọn
                        If Not block Is Nothing AndAlso listBlockName.Contains(block.Name) Then
                            listSP.Add(block)
                        End If
                    Next
                    trans.Commit()
                End Using

                ' sortOption is never 0 or 1 here. Cases 4 and 5 sort on Y alone, so blocks with
                ' equal Y keep their selection order.
                Select Case sortOption
                    Case 0 'Khi đặt số từ dưới lên trên, từ trái qua phải *******************************

                    Case 1 'Khi đặt số từ dưới lên trên, từ phải qua trái ********************************

                    Case 2 'Khi đặt số trên->dưới; trái->phải ********************************************
                        ' Sắp xếp các block theo tọa độ (Y giảm dần, sau đó sắp lại theo X tăng dần)
                        listSP = listSP.OrderByDescending(Function(t) t.Position.Y).OrderBy(Function(c) c.Position.X).ToList
                    Case 3 'Khi đặt số trên->dưới; phải->trái ********************************************
                        ' Sắp xếp các block theo tọa độ (X tăng dần, sau đó sắp lại theo Y giảm dần)
                        listSP = listSP.OrderBy(Function(t) t.Position.X).OrderByDescending(Function(c) c.Position.Y).ToList
                    Case 4 'Khi đặt số trái->phải; trên->dưới ********************************************
                        ' Sắp xếp các block theo tọa độ (Y giảm dần)
                        listSP = listSP.OrderByDescending(Function(c) c.Position.Y).ToList
                    Case 5 'Khi đặt số trái->phải; dưới->trên ********************************************
                        ' Sắp xếp các block theo tọa độ (Y tăng dần)
                        listSP = listSP.OrderBy(Function(t) t.Position.Y).ToList
                End Select

                ' listSP was filled before sorting, so the loop below only appends to listNumber,
                ' which keeps both lists in step.
                Dim so_thu_tu_coc As Integer = numStart
                ' Đặt số thứ tự cho từng block
                For Each blk In listSP
                    Dim sttText As String = CStr(so_thu_tu_coc) ' Số thứ tự hiện tại

                    If so_thu_tu_coc < 10 Then
                        sttText = prefix & "0" & CStr(so_thu_tu_coc) & suffix
                    Else
                        sttText = prefix & CStr(so_thu_tu_coc) & suffix
                    End If

                    listNumber.Add(sttText)

                    AddLText_stt_coc(blk.Position.X + deltaX, blk.Position.Y + deltaY, sttText, textHeight, "")

                    so_thu_tu_coc += 1 ' Tăng số thứ tự
                Next

            End If

' Reached by falling through from the last branch, or by GoTo when picking ends in options 0 and
' 1.
Ve_Bang_Thong_Ke:
            'ĐIỂM ĐẶT BẢNG THỐNG KÊ TỌA ĐỘ
            Dim pto As PromptPointResult = ed.GetPoint(vbLf & "Chọn điểm đặt bảng thống kê cọc:")
            ' Cancelling here leaves the labels already drawn in place without a table.
            If pto.Status <> PromptStatus.OK Then trOuter.Commit() : Exit Sub
            Dim punto2 As Point3d = pto.Value()
            Dim punto3x As Double = punto2.X
            Dim punto3y As Double = punto2.Y

            'BẮT ĐẦU VẼ BẢNG
            AddTitle_stt_coc(punto3x, punto3y)
            'Tạo khung chính
            AddLine_stt_coc(punto3x, punto3y, punto3x + 70.0 * SYS_Scale, punto3y, SYS_Line_Layer) 'Dong dau
            ' The table has one header row plus one row per pile. Column lines sit at 0, 10, 30,
            ' 50 and 70 times SYS_Scale, for example 0, 400, 1200, 2000 and 2800 at scale 40.
            AddLine_stt_coc(punto3x, punto3y, punto3x, punto3y - SYS_Row_Heigth * (listNumber.Count + 1) * SYS_Scale, SYS_Line_Layer) 'Cot trai
            'Tạo cột giữa
            AddLine_stt_coc(punto3x + 10.0 * SYS_Scale, punto3y, punto3x + 10.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (listNumber.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(punto3x + 30.0 * SYS_Scale, punto3y, punto3x + 30.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (listNumber.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(punto3x + 50.0 * SYS_Scale, punto3y, punto3x + 50.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (listNumber.Count + 1) * SYS_Scale, SYS_Line_Layer)
            AddLine_stt_coc(punto3x + 70.0 * SYS_Scale, punto3y, punto3x + 70.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (listNumber.Count + 1) * SYS_Scale, SYS_Line_Layer)

            'Tạo các dòng và điển nội dung
            For Row = 0 To listNumber.Count - 1
                ' The line under each row lies (Row + 1) row heights below the top edge.
                AddLine_stt_coc(punto3x, punto3y - SYS_Row_Heigth * (Row + 1) * SYS_Scale, punto3x + 70.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (Row + 1) * SYS_Scale, SYS_Line_Layer)
                ' Math.Round accepts only 0 to 15 digits, so cob_lam_tron is held to that range
                ' above. Midpoints round to even: with 0 digits, 12.5 gives 12 and 13.5 gives
                ' 14.
                AddRow_stt_coc(punto3x, punto3y - SYS_Row_Heigth * (Row + 1) * SYS_Scale, CStr(Row + 1), listNumber(Row), CStr(Math.Round(listSP(Row).Position.X / 1, cob_lam_tron)), CStr(Math.Round(listSP(Row).Position.Y / 1, cob_lam_tron)))
            Next
            'Tạo dong cuoi
            AddLine_stt_coc(punto3x, punto3y - SYS_Row_Heigth * (listSP.Count + 1) * SYS_Scale, punto3x + 70.0 * SYS_Scale, punto3y - SYS_Row_Heigth * (listSP.Count + 1) * SYS_Scale, SYS_Line_Layer)
            trOuter.Commit()
        End Using
        End Using
    End Sub

    Private Sub frm_stt_coc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    ''' <summary>
    ''' This also runs on the Me.Close calls in the button handlers, so settings are saved whenever
    ''' the form closes.
    ''' </summary>
    Private Sub frm_stt_coc_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim sttPath As String = "STT_COC"
        SaveFormSertting(Me, sttPath)
    End Sub

    Private Sub btnCopyMBCoc_Click(sender As Object, e As EventArgs) Handles btnCopyMBCoc.Click
        ' Hiding the form first lets the user pick in the drawing.
        Me.Hide()
        Mat_Bang_Dam.CopyMatBangCocs.Copy()
        Me.Close()
    End Sub

    Private Sub bDimCoc_Click(sender As Object, e As EventArgs) Handles bDimCoc.Click
        ' The handler runs from a modeless form outside any command, so the document must be
        ' locked before it is changed.
        Using lock As DocumentLock = Curs.Document.LockDocument
            Dim txtHeight As Double = ToDouble(Me.txtHeight.Text(), 100)
            ' A text height of 100 gives 40. CInt rounds halves to even, so 112.5 becomes 112.
            Dim Text_Heigth As Double = txtHeight / 2.5
            Khoi_Tao_Dim_Style(CInt(Text_Heigth))
            Mat_Bang_Dam.MyCommands.cmd_dimcot_vb(CInt(txtHeight))
        End Using
    End Sub

End Class
