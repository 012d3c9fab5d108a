' Edits the three axis lists behind the form's grid preview and handles panning, zooming and a
' crosshair on its two preview boxes. Liv_X, Liv_Y and Liv_Z hold one row per axis: the row
' number, the spacing in column 1 and the cumulative position in column 2. Rows with more than
' five columns also carry three size values. Each add, edit or delete rewrites the affected rows,
' then redraws PicXY through Ve_hinh_truc_XY or Pic_Z through Ve_hinh_cao_Z. Z changes are also
' saved with TangZManager.SaveTangZ and reloaded into the 3D view when one is open. Both boxes
' share the pan offsets mox and moy, the drag flag mov, zoomFactor, kkkkk, TrackBar1 and
' lastMousePosition.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'Nút phóng to - thu nhỏ lưới

#Region "PAN và ZOOM CHO TRỤC X,Y"
    ' Thêm biến để lưu vị trí chuột

    Dim lastMousePosition As Point
    ''' <summary>
    ''' Copies the focused X row into the edit boxes so an edit starts from its current values. The
    ''' spacing is always copied; the three size boxes are filled only for rows of six or more
    ''' columns, and shorter rows leave them unchanged. Only AutoCAD runtime exceptions are caught,
    ''' so any other exception propagates.
    ''' </summary>
    Private Sub Liv_X_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_X.SelectedIndexChanged
        Try
            Dim x As ListView = DirectCast(sender, ListView)

            ' The event also fires when a selection is cleared, and FocusedItem can be Nothing,
            ' for example once every row has been removed.
            If x.FocusedItem Is Nothing Then
                Return
            End If

            Dim I1 As Integer = CInt(x.FocusedItem.Index)
            If I1 < 0 Then
                Return
            End If

            txt_kcX.Text = x.Items(I1).SubItems(1).Text
            ' A count above 5 means index 5 exists, so columns 3 to 5 can all be read.
            If x.Items(I1).SubItems.Count > 5 Then
                txt_BX.Text = x.Items(I1).SubItems(3).Text
                txt_HX.Text = x.Items(I1).SubItems(4).Text
                txt_B1X.Text = x.Items(I1).SubItems(5).Text
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try

    End Sub
    Private Sub btn_del_all_x_Click(sender As Object, e As EventArgs) Handles btn_del_all_x.Click
        Try
            ' Removing from the end keeps the indices of the rows not yet removed valid. The
            ' redraw below runs even when the list was already empty.
            For idx As Integer = Liv_X.Items.Count - 1 To 0 Step -1
                Liv_X.Items.RemoveAt(idx)
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub


#End Region

#Region "PAN và ZOOM CHO TRỤC Y"
    ''' <summary>
    ''' Clears every Y row from the end, as the X version does, then redraws.
    ''' </summary>
    Private Sub btn_del_all_y_Click(sender As Object, e As EventArgs) Handles btn_del_all_y.Click
        Try
            For idx As Integer = Liv_Y.Items.Count - 1 To 0 Step -1
                Liv_Y.Items.RemoveAt(idx)
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' Parsing into kcY only checks that the spacing is a number; the trimmed text is what gets
    ''' stored. For example, spacings 0, 3000, 4500 have cumulative values 0, 3000, 7500; editing
    ''' row index 1 to 3500 gives 0, 3500, 8000.
    ''' </summary>
    Private Sub btnSuaY_Click(sender As Object, e As EventArgs) Handles btnSuaY.Click
        Try
            If Liv_Y.Items.Count = 0 Then
                MsgBox("The line has no information.", vbOKOnly, "Notification")
                Exit Sub
            End If
            If Liv_Y.SelectedItems.Count > 0 Then
                ' The selected row is edited and re-totalled from that row down.
                Dim I1 As Integer = Liv_Y.SelectedIndices(0)
                Dim kcY As Decimal
                If Not Decimal.TryParse(txt_kcY.Text.Trim(), kcY) Then
                    MsgBox("The spacing must be a number.", vbOKOnly, "Notification")
                    Exit Sub
                End If
                Liv_Y.Items(I1).SubItems(1).Text = txt_kcY.Text.Trim()
                ' A three-column row, such as the first row THEM_TRUC_Y creates, has only its
                ' spacing changed.
                If Liv_Y.Items(I1).SubItems.Count > 5 Then
                    Liv_Y.Items(I1).SubItems(3).Text = txt_BY.Text.Trim()
                    Liv_Y.Items(I1).SubItems(4).Text = txt_HY.Text.Trim()
                    Liv_Y.Items(I1).SubItems(5).Text = txt_B1Y.Text.Trim()
                End If
                ' This must follow the write to column 1, because UpdateRowIndex_Y reads the new
                ' spacing from there.
                UpdateRowIndex_Y(I1)
                Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
            Else
                MsgBox("Select the axis to edit.", vbOKOnly, "Notification")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
    Private Sub btnXoaY_Click(sender As Object, e As EventArgs) Handles btnXoaY.Click
        If Liv_Y.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
            Exit Sub
        End If
        If Liv_Y.SelectedItems.Count <= 0 Then
            MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
            Exit Sub
        End If

        Try
            ' After RemoveAt, the rows below move up into selectedIndex, so re-totalling from that
            ' index renumbers them. For example, spacings 0, 3000, 4500, 6000 with index 2 deleted
            ' leave 0, 3000, 6000, numbered 1 to 3 with cumulative values 0, 3000, 9000. Deleting
            ' the last row leaves the loop nothing to do.
            Dim selectedIndex As Integer = Liv_Y.SelectedIndices(0) ' Index của dòng được chọn

            ' Xóa dòng đã chọn khỏi ListView
            Liv_Y.Items.RemoveAt(selectedIndex)
            ' Cập nhật lại số thứ tự
            UpdateRowIndex_Y(selectedIndex)
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub
    Private Sub btnThemY_Click(sender As Object, e As EventArgs) Handles btnThemY.Click
        THEM_TRUC_Y()
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Disables txt_BY and txt_B1Y on every call, before either branch runs. The first row is
    ''' numbered 1 with spacing and cumulative 0 and has only three columns, whatever txt_kcY holds.
    ''' Every later row is numbered Count + 1, with the number stored as text.
    ''' </summary>
    Public Sub THEM_TRUC_Y()
        txt_BY.Enabled = False
        txt_B1Y.Enabled = False
        Dim lv As ListViewItem
        Dim dai As Decimal
        If Liv_Y.Items.Count = 0 Then

            lv = New ListViewItem(Liv_Y.Items.Count + 1)
            lv.SubItems.Add(0)
            lv.SubItems.Add(0)

            Liv_Y.Items.Add(lv)
            Exit Sub
        Else
            ' A non-numeric spacing adds nothing here, but btnThemY still redraws.
            If IsNumeric(txt_kcY.Text) = False Then Exit Sub
            lv = New ListViewItem(Liv_Y.Items.Count + 1)
            lv.SubItems.Add(txt_kcY.Text)
            ' The cumulative value is the sum of every existing spacing plus the new one. For
            ' example, spacings 0, 3000 and 4500 plus a new 6000 give 13500. Fractions are kept,
            ' as UpdateRowIndex_Y gives them.
            dai = 0
            For i As Integer = 0 To Liv_Y.Items.Count - 1

                ' Each column-1 text is converted to Decimal implicitly, so every existing row
                ' must already hold a number there.
                dai += Liv_Y.Items(i).SubItems(1).Text
            Next
            dai = dai + txt_kcY.Text
            lv.SubItems.Add(dai)
            ' Later rows get six columns, so the selection and edit handlers treat them as sized
            ' rows.
            lv.SubItems.Add(txt_BY.Text)
            lv.SubItems.Add(txt_HY.Text)
            lv.SubItems.Add(txt_B1Y.Text)
            Liv_Y.Items.Add(lv)

        End If

    End Sub
    ''' <summary>
    ''' Mirrors the X selection handler, filling the Y edit boxes from the focused row.
    ''' </summary>
    Private Sub Liv_y_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_Y.SelectedIndexChanged
        Try
            Dim x As ListView = DirectCast(sender, ListView)

            If x.FocusedItem Is Nothing Then
                Return
            End If

            Dim I1 As Integer = CInt(x.FocusedItem.Index)
            If I1 < 0 Then
                Return
            End If

            txt_kcY.Text = x.Items(I1).SubItems(1).Text
            If x.Items(I1).SubItems.Count > 5 Then
                txt_BY.Text = x.Items(I1).SubItems(3).Text
                txt_HY.Text = x.Items(I1).SubItems(4).Text
                txt_B1Y.Text = x.Items(I1).SubItems(5).Text
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Walks rows i to the end in order. Each row's number becomes j + 1, and its cumulative value
    ''' becomes its own spacing plus the previous row's cumulative value, which the previous pass
    ''' has already updated; row 0's cumulative is its own spacing. Starting at i assumes row i - 1
    ''' is already correct. Decimal.Parse throws on text that is not a number in the current
    ''' culture.
    ''' </summary>
    Private Sub UpdateRowIndex_Y(ByVal i As Integer)
        ' Cập nhật lại số thứ tự của các dòng sau dòng bị xóa
        For j As Integer = i To Liv_Y.Items.Count - 1
            Dim kc_sethu As Decimal = Decimal.Parse(Liv_Y.Items(j).SubItems(1).Text)
            Dim kc_tichluy_sethu_0 As Decimal = 0
            If j > 0 Then
                kc_tichluy_sethu_0 = Decimal.Parse(Liv_Y.Items(j - 1).SubItems(2).Text)
            End If
            ' Both values are written back as text through implicit conversion.
            Liv_Y.Items(j).SubItems(0).Text = (j + 1) ' Cập nhật lại index
            Liv_Y.Items(j).SubItems(2).Text = kc_sethu + kc_tichluy_sethu_0

        Next
    End Sub

#End Region

#Region "Z_AXIS"
    ''' <summary>
    ''' Takes the row from FocusedItem and stores the trimmed spacing text as typed, then renumbers
    ''' and re-totals through UpdateRowIndex. The list is updated first, then redrawn, saved and
    ''' reloaded into 3D, so the saved and reloaded data include the edit. The reload is skipped
    ''' when Tao3DWPF.Instance is Nothing.
    ''' </summary>
    Private Sub btnSuaZ_Click(sender As Object, e As EventArgs) Handles btnSuaZ.Click
        Try
            If Liv_Z.Items.Count = 0 Then
                MsgBox("The line has no information.", vbOKOnly, "Notification")
                Exit Sub
            End If
            If Liv_Z.SelectedItems.Count <= 0 Then
                MsgBox("Select the axis to edit.", vbOKOnly, "Notification")
                Exit Sub
            End If

            Dim I1 As Integer = Liv_Z.FocusedItem.Index
            Liv_Z.Items(I1).SubItems(1).Text = txt_kcZ.Text.Trim()
            UpdateRowIndex(Liv_Z, I1)

            Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
            ' --- TỰ ĐỘNG LƯU TANGZ ---
            TangZManager.SaveTangZ(Liv_Z)
            ' --- CẬP NHẬT (RELOAD) VIEW 3D ---
            Tao3DWPF.Instance?.ReloadData()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes and re-totals the selected Z row the way the Y delete does, then redraws, saves and
    ''' reloads the 3D view.
    ''' </summary>
    Private Sub btnXoaZ_Click(sender As Object, e As EventArgs) Handles btnXoaZ.Click
        If Liv_Z.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
            Exit Sub
        End If
        If Liv_Z.SelectedItems.Count <= 0 Then
            MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
            Exit Sub
        End If
        Try
            Dim selectedIndex As Integer = Liv_Z.SelectedIndices(0) ' Index của dòng được chọn

            ' Xóa dòng đã chọn khỏi ListView
            Liv_Z.Items.RemoveAt(selectedIndex)
            ' Cập nhật lại số thứ tự
            UpdateRowIndex(Liv_Z, selectedIndex)
            Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
            TangZManager.SaveTangZ(Liv_Z)
            Tao3DWPF.Instance?.ReloadData()


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Saves and reloads even when THEM_TRUC_Z added no row because the spacing was not numeric.
    ''' </summary>
    Private Sub btnThemZ_Click(sender As Object, e As EventArgs) Handles btnThemZ.Click
        THEM_TRUC_Z()
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
        TangZManager.SaveTangZ(Liv_Z)
        Tao3DWPF.Instance?.ReloadData()
    End Sub
    ''' <summary>
    ''' Clears every Z row from the end, then saves the now empty list and reloads the 3D view.
    ''' </summary>
    Private Sub btn_del_all_z_Click(sender As Object, e As EventArgs) Handles btn_del_all_z.Click
        Try
            For idx As Integer = Liv_Z.Items.Count - 1 To 0 Step -1
                Liv_Z.Items.RemoveAt(idx)
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
        TangZManager.SaveTangZ(Liv_Z)
        Tao3DWPF.Instance?.ReloadData()
    End Sub
    ''' <summary>
    ''' Adds a Z row first, then lets the user pick points in the drawing and rebuilds the axis list
    ''' from their Y coordinates. SYS_GET_OUT is reset before picking; if it is True after
    ''' Get_Point_Array returns, nothing is rebuilt. The save and the 3D reload come after the Using
    ''' block, so they run on every path, including that one and the too-few-points case.
    ''' </summary>
    Private Sub btn_Get_data_z_Click(sender As Object, e As EventArgs) Handles btn_Get_data_z.Click
        THEM_TRUC_Z()

        Dim col_point As New ArrayList
        molSYS_VAR.SYS_GET_OUT = False
        ' The form is hidden so the user can pick in the drawing window. Leaving the Using block
        ' shows it again on every path.
        Using ui As EditorUserInteraction = Core.Application.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)

        col_point = Get_Point_Array("Chọn các điểm là các trục: ")
        If molSYS_VAR.SYS_GET_OUT = True Then
            'TẠO SỰ KIỆN CHO NGƯỜI SỬ DỤNG NHẤN NÚT THỪA 1 LẦN         
        Else
            If col_point.Count < 2 Then
                MsgBox("Số lượng điểm chọn tối thiểu là 2!", vbInformation, "Thông báo!")
            Else
                Using DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument
                    ' Beam_DIM_Axis_List is filled from index 1, and these loops never read index
                    ' 0. Each Y is rounded to a whole unit and kept only if it is not already
                    ' listed. For example, picks at Y 0.4, 3000.2 and 0.1 give two entries, 0 and
                    ' 3000. Math.Round on a Double rounds halves to even, so 2.5 becomes 2.
                    Beam_DIM_Axis_Num = 0
                    For i As Integer = 1 To col_point.Count
                        Dim pt As Point3d = col_point(i - 1)
                        Dim tmp_y As Decimal = Math.Round(pt.Y)
                        Dim is_available As Boolean = False
                        For j As Integer = 1 To Beam_DIM_Axis_Num
                            If Beam_DIM_Axis_List(j) = tmp_y Then
                                is_available = True
                                Exit For
                            End If
                        Next
                        If is_available = False Then
                            Beam_DIM_Axis_Num += 1
                            ' Grows the array by one and keeps the entries already found.
                            ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                            Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = tmp_y
                        End If
                    Next
                    ' Without Preserve, this resets Beam_DIM_SUP_List to Beam_DIM_Axis_Num + 1
                    ' default elements, matching the new axis count.
                    ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
                    ' These three routines run in this order while the document lock is held.
                    Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
                    Relist_Axis_Y()
                    Relist_Support()
                End Using
            End If
        End If
        End Using
        ' --- TỰ ĐỘNG LƯU TANGZ ---
        TangZManager.SaveTangZ(Liv_Z)
        ' --- CẬP NHẬT (RELOAD) VIEW 3D ---
        Tao3DWPF.Instance?.ReloadData()
    End Sub

    ''' <summary>
    ''' Appends a Z row the way THEM_TRUC_Y does, but Z rows have only three columns and dai is an
    ''' Integer, so each partial sum is rounded on assignment. For example, spacings 0, 2500.4,
    ''' 3000.4 plus a new 100 sum to 2500, then 5500, then 5600, not 5600.8.
    ''' </summary>
    Public Sub THEM_TRUC_Z()
        Dim lv As ListViewItem
        Dim dai As Integer
        If Liv_Z.Items.Count = 0 Then

            lv = New ListViewItem(Liv_Z.Items.Count + 1)
            lv.SubItems.Add(0)
            lv.SubItems.Add(0)

            Liv_Z.Items.Add(lv)
            Exit Sub
        Else
            If IsNumeric(txt_kcZ.Text) = False Then Exit Sub
            lv = New ListViewItem(Liv_Z.Items.Count + 1)
            lv.SubItems.Add(txt_kcZ.Text)
            dai = 0
            For i As Integer = 0 To Liv_Z.Items.Count - 1

                dai += Liv_Z.Items(i).SubItems(1).Text
            Next
            dai = dai + txt_kcZ.Text
            lv.SubItems.Add(dai)
            Liv_Z.Items.Add(lv)

        End If
    End Sub
    ''' <summary>
    ''' Copies only the spacing, since Z rows have no size columns.
    ''' </summary>
    Private Sub Liv_Z_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_Z.SelectedIndexChanged
        Try

            Dim x As ListView = DirectCast(sender, ListView)

            If x.FocusedItem Is Nothing Then
                Return
            End If

            Dim I1 As Integer = CInt(x.FocusedItem.Index)
            If I1 < 0 Then
                Return
            End If

            txt_kcZ.Text = x.Items(I1).SubItems(1).Text

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try

    End Sub
#End Region

#Region "sự kiện nhấn chuột"
    ''' <summary>
    ''' Stores the press point minus the current offset, and MouseMove later sets the offset to the
    ''' mouse position minus this value. For example, with offset (10, 0), a press at (100, 50)
    ''' stores (90, 50); moving to (130, 60) gives an offset of (40, 10).
    ''' </summary>
    Private Sub ptr_ve_luoi_form_MouseDown(sender As Object, e As MouseEventArgs) Handles PicXY.MouseDown
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)

    End Sub
    ''' <summary>
    ''' The label shows the mouse position minus the pan offset. PicXY.MouseMove is also handled by
    ''' Picture_2_MouseMove and PicXY_MouseMove, and each of them runs on every move.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_MouseMove(sender As Object, e As MouseEventArgs) Handles PicXY.MouseMove
        lbl_toa_do.Text = "Tọa độ:  (X=" & CStr(e.X - mox) & " , Y=" & CStr(e.Y - moy) & ")"


        If mov Then
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X
            moy = e.Y - m_D.Y
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)

        End If
    End Sub
    ''' <summary>
    ''' Ends the drag. PicXY_MouseUp also handles this event and does the same.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_MouseUp(sender As Object, e As MouseEventArgs) Handles PicXY.MouseUp
        mov = False
        Me.Cursor = Cursors.Default

        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' Resets only the pan. PicXY_DoubleClick, which handles the same event, also resets TrackBar1
    ''' and kkkkk.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_DoubleClick(sender As Object, e As EventArgs) Handles PicXY.DoubleClick
        mox = 0
        moy = 0
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' With the left button held, a small cross is drawn directly; otherwise the cursor and stored
    ''' crosshair point are updated.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PicXY.MouseMove
        ' Vẽ chữ thập khi nhấn nút chuột
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Drawing through CreateGraphics is not retained by the control, so the next paint or redraw
    ''' of PicXY replaces it. Clear first blanks the whole visible box, leaving only a 40-pixel
    ''' cross.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        ' Vẽ chữ thập
        Using g As Graphics = PicXY.CreateGraphics()
            ' Xóa hình ảnh cũ
            g.Clear(Color.White)
            ' Vẽ đường ngang
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            ' Vẽ đường dọc
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ''' <summary>
    ''' Invalidate only queues a repaint, so the Paint handler, which runs later, sees the position
    ''' stored on the following line. lastMousePosition is shared with Pic_Z's handlers, so moving
    ''' over either box changes what the other draws on its next paint.
    ''' </summary>
    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra xem chuột có nằm trong PictureBox không
        If PicXY.ClientRectangle.Contains(location) Then
            ' Nếu nằm trong, thay đổi con trỏ chuột thành hình chữ thập
            PicXY.Cursor = Cursors.Cross

            ' Vẽ chữ thập khi chuột di chuyển trong PictureBox
            ' Lưu vị trí chuột
            PicXY.Invalidate()
            lastMousePosition = location
        Else
            ' Nếu không nằm trong, đặt lại con trỏ chuột về mặc định
            PicXY.Cursor = Cursors.Default
        End If


    End Sub


#End Region

#Region "Zoom ở giữa"

    ''' <summary>
    ''' Draws white lines reaching 2000 pixels each way from the stored point. Point.Empty is (0,
    ''' 0), so nothing is drawn before the first move or when the point is exactly (0, 0).
    ''' </summary>
    Private Sub ptr_ve_luoi_form_Paint(sender As Object, e As PaintEventArgs) Handles PicXY.Paint
        ' Vẽ chữ thập an toàn khi chuột di chuyển
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Each wheel event scales zoomFactor once by 1.05, whatever the size of Delta. For example, 1
    ''' becomes 1.05 and then 1.1025 after two steps in, and one step out divides by 1.05 again.
    ''' zoomFactor is shared with Pic_Z's wheel handler.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicXY.MouseWheel
        If e.Delta <> 0 Then
            ' Xác định hướng zoom
            If e.Delta > 0 Then
                ' Zoom in
                zoomFactor *= 1.05
            Else
                ' Zoom out
                zoomFactor /= 1.05
            End If

            ' Vẽ lại hình ảnh
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
        End If
    End Sub
#Region "PAN và ZOOM"
    'Xử lý sự kiện kéo chuột

    Private Sub PicXY_MouseDown(sender As Object, e As MouseEventArgs) Handles PicXY.MouseDown
        ' Stores the same value as ptr_ve_luoi_form_MouseDown, which also handles PicXY.MouseDown.
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub

    ''' <summary>
    ''' Both PicXY move handlers read the same m_D and the same event position, so they agree on mox
    ''' and moy. This one writes lb_pixel rather than lbl_toa_do.
    ''' </summary>
    Private Sub PicXY_MouseMove(sender As Object, e As MouseEventArgs) Handles PicXY.MouseMove

        lb_pixel.Text = "Tọa độ: (" & CStr(e.X - mox) & " , " & CStr(e.Y - moy) & ")"

        If mov Then
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X
            moy = e.Y - m_D.Y
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)

        End If
    End Sub
    Private Sub PicXY_MouseUp(sender As Object, e As MouseEventArgs) Handles PicXY.MouseUp
        mov = False
        Me.Cursor = Cursors.Default
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
#End Region

#Region "CÁC SỰ KIỆN NÚT THU PHÓNG MÀN HÌNH"
    ''' <summary>
    ''' Setting TrackBar1.Value outside Minimum to Maximum throws ArgumentOutOfRangeException, and
    ''' the empty Catch swallows it, so at the lowest step nothing changes and nothing is redrawn.
    ''' For example, a 600 by 400 box at step 2 gives kkkkk = (400 - 150) * 2 = 500.
    ''' </summary>
    Private Sub btn_ThuNho_Click(sender As Object, e As EventArgs) Handles btn_ThuNho.Click
        Try

            TrackBar1.Value -= 1
            kkkkk = (Math.Min(PicXY.Width, PicXY.Height) - 150) * TrackBar1.Value
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' At Maximum the assignment throws and the click does nothing, as at the lower limit.
    ''' </summary>
    Private Sub btn_PhongTo_Click(sender As Object, e As EventArgs) Handles btn_PhongTo.Click
        Try

            TrackBar1.Value += 1
            kkkkk = (Math.Min(PicXY.Width, PicXY.Height) - 150) * TrackBar1.Value
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Resets the pan and the step, which gives kkkkk = 250 for a 600 by 400 box. zoomFactor is
    ''' left as it is.
    ''' </summary>
    Private Sub btn_Restore_Click(sender As Object, e As EventArgs) Handles btn_Restore.Click
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(PicXY.Width, PicXY.Height) - 150) * TrackBar1.Value

        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
#End Region

    Private Sub PicXY_DoubleClick(sender As Object, e As EventArgs) Handles PicXY.DoubleClick
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(PicXY.Width, PicXY.Height) - 150) * TrackBar1.Value
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' Sets the pan offsets from moxo and moyo rather than zeroing them, then recomputes kkkkk for
    ''' the new step.
    ''' </summary>
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll


        mox = moxo
        moy = moyo
        kkkkk = (Math.Min(PicXY.Width, PicXY.Height) - 150) * TrackBar1.Value
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)


    End Sub
    ''' <summary>
    ''' mox, moy, TrackBar1 and kkkkk are the same fields the PicXY handlers set; here kkkkk is
    ''' sized from Pic_Z.
    ''' </summary>
    Private Sub Pic_Z_DoubleClick(sender As Object, e As EventArgs) Handles Pic_Z.DoubleClick

        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(Pic_Z.Width, Pic_Z.Height) - 150) * TrackBar1.Value
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
    End Sub
    ''' <summary>
    ''' Starts a drag on Pic_Z using the same shared mov and offset fields as PicXY.
    ''' </summary>
    Private Sub Pic_Z_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic_Z.MouseDown
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub
    ''' <summary>
    ''' Writes to the same lb_pixel label as the PicXY move handler.
    ''' </summary>
    Private Sub Pic_Z_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic_Z.MouseMove

        lb_pixel.Text = "Tọa độ: (" & CStr(e.X - mox) & " , " & CStr(e.Y - moy) & ")"

        If mov Then
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X
            moy = e.Y - m_D.Y

            Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
        End If
    End Sub
    Private Sub Pic_Z_MouseUp(sender As Object, e As MouseEventArgs) Handles Pic_Z.MouseUp
        mov = False
        Me.Cursor = Cursors.Default
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
    End Sub
    ''' <summary>
    ''' Applies the same 1.05 step to the shared zoomFactor and redraws the Z view.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_MouseWheelZ(sender As Object, e As MouseEventArgs) Handles Pic_Z.MouseWheel
        If e.Delta <> 0 Then
            ' Xác định hướng zoom
            If e.Delta > 0 Then
                ' Zoom in
                zoomFactor *= 1.05
            Else
                ' Zoom out
                zoomFactor /= 1.05
            End If
            ' Vẽ lại hình ảnh
            Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors Picture_2_MouseMove for Pic_Z.
    ''' </summary>
    Private Sub Picture_2_MouseMoveZ(sender As Object, e As MouseEventArgs) Handles Pic_Z.MouseMove
        ' Vẽ chữ thập khi nhấn nút chuột
        If e.Button = MouseButtons.Left Then
            DrawCrosshairZ(e.Location)
        Else
            UpdateCrosshairPositionZ(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Behaves like DrawCrosshair, drawing on Pic_Z.
    ''' </summary>
    Private Sub DrawCrosshairZ(location As Point)
        ' Vẽ chữ thập
        Using g As Graphics = Pic_Z.CreateGraphics()
            ' Xóa hình ảnh cũ
            g.Clear(Color.White)
            ' Vẽ đường ngang
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            ' Vẽ đường dọc
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ''' <summary>
    ''' Writes to the same lastMousePosition that PicXY's paint handler reads.
    ''' </summary>
    Private Sub UpdateCrosshairPositionZ(location As Point)
        ' Kiểm tra xem chuột có nằm trong PictureBox không
        If Pic_Z.ClientRectangle.Contains(location) Then
            ' Nếu nằm trong, thay đổi con trỏ chuột thành hình chữ thập
            Pic_Z.Cursor = Cursors.Cross

            ' Vẽ chữ thập khi chuột di chuyển trong PictureBox
            ' Lưu vị trí chuột
            Pic_Z.Invalidate()
            lastMousePosition = location
        Else
            ' Nếu không nằm trong, đặt lại con trỏ chuột về mặc định
            Pic_Z.Cursor = Cursors.Default
        End If


    End Sub
    ''' <summary>
    ''' Draws the same white lines as PicXY's paint handler, from the shared point.
    ''' </summary>
    Private Sub ptr_ve_luoi_form_PaintZ(sender As Object, e As PaintEventArgs) Handles Pic_Z.Paint
        ' Vẽ chữ thập an toàn khi chuột di chuyển
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' Only redraws with the new check state; nothing is saved or reloaded.
    ''' </summary>
    Private Sub chkXZ_CheckedChanged(sender As Object, e As EventArgs) Handles chkXZ.CheckedChanged
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
    End Sub
End Class
