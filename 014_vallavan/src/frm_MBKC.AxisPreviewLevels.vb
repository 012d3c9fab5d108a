' Manages the axis and level tables of the plan form and turns them into a live preview and an
' AutoCAD drawing. Liv_Y and Liv_H hold one row per axis or level: an index, the spacing from the
' previous row, the running coordinate, and optional section sizes. The add, edit and delete
' handlers keep that running coordinate cumulative, and the drawing code relies on it by reading
' the last row as the total extent. Both picture boxes share one pan state (mox, moy, m_D, mov)
' and one zoom factor (kkkkk, driven by TrackBar1), and every change triggers a redraw. Export
' hides the form, asks for an insertion point pt, then draws axis lines, dimensions, bubble blocks
' and labels relative to pt.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends a Y axis row. The first row is always the origin, with spacing 0 and coordinate 0.
    ''' Each later row stores the new spacing and a coordinate equal to the sum of all existing
    ''' spacings plus the new one. Example: spacings 0, 3000 and 4500 plus a new 6000 give 13500.
    ''' Non-numeric input adds nothing.
    ''' </summary>
    Public Sub THEM_TRUC_Y()
        txt_BY.Enabled = False
        txt_B1Y.Enabled = False

        ' The origin row gets only three columns, so the selection handler skips its size fields
        ' because its SubItems.Count is 3, not more than 5.
        If Liv_Y.Items.Count = 0 Then
            Dim lv As New ListViewItem(Liv_Y.Items.Count + 1)
            lv.SubItems.Add(0)
            lv.SubItems.Add(0)
            Liv_Y.Items.Add(lv)
        Else
            If IsNumeric(txt_kcY.Text) Then
                Dim lv As New ListViewItem(Liv_Y.Items.Count + 1)
                lv.SubItems.Add(txt_kcY.Text)
                Dim cao As Integer = 0
                For i As Integer = 0 To Liv_Y.Items.Count - 1
                    cao += Liv_Y.Items(i).SubItems.Item(1).Text
                Next
                cao += txt_kcY.Text
                lv.SubItems.Add(cao)
                lv.SubItems.Add(txt_BY.Text)
                lv.SubItems.Add(txt_HY.Text)
                lv.SubItems.Add(txt_B1Y.Text)
                Liv_Y.Items.Add(lv)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the focused row back into the input boxes. The size boxes are filled only for full
    ''' six-column rows; the origin row lacks those columns.
    ''' </summary>
    Private Sub Liv_y_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liv_Y.SelectedIndexChanged
        Dim lvy As ListView = sender
        Dim nIndex As Integer = lvy.FocusedItem.Index
        If nIndex >= 0 Then
            txt_kcY.Text = lvy.Items(nIndex).SubItems(1).Text
            If lvy.Items(nIndex).SubItems.Count > 5 Then
                txt_BY.Text = lvy.Items(nIndex).SubItems(3).Text
                txt_HY.Text = lvy.Items(nIndex).SubItems(4).Text
                txt_B1Y.Text = lvy.Items(nIndex).SubItems(5).Text
            End If
        End If
    End Sub
    'CAP NHAT LAI STT VA CAO DO MAT BANG
    Private Sub UpdateRowIndex_Y(ByVal i As Integer)
        ' Renumbers rows from index i onward and rebuilds each coordinate as its own spacing plus
        ' the previous row's already-updated coordinate. Rows above i stay untouched. Example:
        ' spacings 0, 3000, 4500 with coordinates 0, 3000, 7500; deleting row 1 and calling with
        ' i=1 gives the new row 1 a coordinate of 4500 + 0 = 4500.
        Dim cao1 As Decimal = 0
        Dim stt As Decimal = 0
        For Row As Integer = i To Liv_Y.Items.Count - 1
            stt = Decimal.Parse(Liv_Y.Items(Row).SubItems(1).Text)
            cao1 = 0
            ' Row 0 has no predecessor, so its coordinate equals its own spacing.
            If Row > 0 Then
                cao1 = Decimal.Parse(Liv_Y.Items(Row - 1).SubItems(2).Text)
            End If
            Liv_Y.Items(Row).SubItems(0).Text = (Row + 1)
            Liv_Y.Items(Row).SubItems(2).Text = stt + cao1
        Next Row
    End Sub

    ''' <summary>
    ''' Shares PictureBox1.MouseMove with PictureBox1_MouseMove below, so both run on every move.
    ''' This one handles only the crosshair, while the other handles panning.
    ''' </summary>
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    ''' <summary>
    ''' Draws straight onto the control through CreateGraphics, so nothing is kept. The white clear
    ''' wipes the current picture, and the next Paint or redraw erases the 40-pixel cross.
    ''' </summary>
    Private Sub DrawCrosshair(ByVal location As Point)
        Using g As Graphics = PictureBox1.CreateGraphics()
            g.Clear(System.Drawing.Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub
    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        Dim clientBounds As Rectangle = PictureBox1.ClientRectangle
        ' Outside the client area only the cursor is reset, and lastMousePosition keeps its last
        ' inside value.
        If clientBounds.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            ' Invalidate raises Paint, which draws the long guide lines at the newly stored
            ' position.
            PictureBox1.Invalidate()
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        'Cross dinh vi PictureBox1
        If lastMousePosition <> Point.Empty Then
            ' The 2000-pixel half-lengths make each line span the whole box from the stored point.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    'Di chuyen hinh can giua
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Starts a pan. m_D stores the mouse position minus the current offset, so while dragging
        ' the offset is recomputed as mouse minus m_D and the picture stays under the cursor.
        ' Example: mox=100 and a click at X=250 give m_D.X=150, then a move to X=300 gives
        ' mox=150.
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Shows the cursor position in picture coordinates, meaning screen pixels minus the pan
        ' offset.
        lb_pixel.Text = "Tọa độ: (" + (e.X - mox).ToString + " , " + (e.Y - moy).ToString + ")"
        If mov Then 'kéo chuột 
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X 'm_D: vi trí chuột lúc rời nút
            moy = e.Y - m_D.Y 'vị trí XY của đối tượng
            Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
        End If
    End Sub

    ''' <summary>
    ''' Ends the drag and redraws once more at the final offset.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        mov = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' Zooms out one step. The scale is the smaller picture side minus 150, multiplied by the
    ''' TrackBar value. Example: a 600x450 box at value 3 gives 300*3 = 900. Setting a TrackBar
    ''' value outside Minimum..Maximum throws, and the empty Catch makes the button do nothing at
    ''' the limit.
    ''' </summary>
    Private Sub btn_ThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ThuNho.Click
        Try
            TrackBar1.Value -= 1
            kkkkk = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
            Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Zooms in one step using the same scale formula, and is likewise a no-op at
    ''' TrackBar1.Maximum.
    ''' </summary>
    Private Sub btn_PhongTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PhongTo.Click
        Try
            TrackBar1.Value += 1
            kkkkk = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
            Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resets pan to zero and zoom to step 1, then redraws. The double-click handler below repeats
    ''' the same reset.
    ''' </summary>
    Private Sub btn_Restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Restore.Click
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub
    ''' <summary>
    ''' Scrolling restores the offsets held in moxo and moyo before rescaling, so any manual pan
    ''' made since then is discarded.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        mox = moxo
        moy = moyo
        kkkkk = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Exports the drawing. Both axis lists must have rows, because Drawwing_Axis reads the last
    ''' row of each. Only AutoCAD runtime exceptions are caught here, and the form is closed after
    ''' the message, a caught error, or a successful drawing.
    ''' </summary>
    Private Sub btn_xuat_ban_ve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_xuat_ban_ve.Click
        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        Try
            If Liv_Y.Items.Count = 0 Then
                MsgBox("Chưa nhập hệ trục theo phương Y!", MsgBoxStyle.Exclamation, "Thông báo")
            ElseIf Liv_X.Items.Count = 0 Then
                MsgBox("Chưa nhập hệ trục theo phương X!", MsgBoxStyle.Exclamation, "Thông báo")
            Else
                Me.Hide()
                ' The insertion point is stored in pt, which every coordinate in Drawwing_Axis is
                ' offset from.
                GetPoint(Point3d.Origin, pt, {"Chọn điểm chèn..."})
                Call Drawwing_Axis()
                Call customOverKill1()

                Dim ed As Editor = _
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ed.WriteMessage(vbLf + "Cảm ơn bạn đã sử dụng sxCAD!")
                Call SetLayerColor_SETUP()
            End If
        Catch exx As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(exx.Message, MsgBoxStyle.Exclamation, "Thông báo !")
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws axes relative to pt. On Error Resume Next makes any failing statement, such as a bad
    ''' cell, silently continue with the next one. x_m and y_m are the last rows' cumulative
    ''' coordinates, so they equal the full plan extent only when the lists are cumulative and
    ''' ascending.
    ''' </summary>
    Sub Drawwing_Axis()
        On Error Resume Next
        Dim x_m As Integer = Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text.ToString)
        Dim y_m As Integer = Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString)

        'VE THEO PHUONG Y
        Dim A As Integer = 700
        ' A=700 is how far axis lines overrun the extent. B=1000 is the offset of the spacing
        ' dimension points, C=1800 the line position of the spacing dimensions, and D=2600 the
        ' overall dimension line and the bubble and label offset.
        Dim B As Integer = 1000
        Dim C As Integer = 800 + B
        Dim D As Integer = 1600 + B

        ' Each Y row becomes a horizontal axis line from pt.X-700 to pt.X+x_m+700 at height
        ' pt.Y+y.
        For i = 0 To Liv_Y.Items.Count - 1
            Dim y As Integer = Liv_Y.Items(i).SubItems(2).Text
            AddlineNetDut1(pt.X - A, pt.Y + y, pt.X + x_m + A, pt.Y + y, "LA.TRUC", 30)
            ' Spacing dimensions are placed only between consecutive rows, on both sides, so the
            ' last row adds none.
            If i < Liv_Y.Items.Count - 1 Then
                Dim y1_ As Decimal = Liv_Y.Items(i).SubItems(2).Text
                Dim y2_ As Decimal = Liv_Y.Items(i + 1).SubItems(2).Text
                AddDim_MB(pt.X - B, pt.Y + y1_, pt.X - B, pt.Y + y2_, pt.X - C, pt.Y, 90)
                AddDim_MB(pt.X + B + x_m, pt.Y + y1_, pt.X + B + x_m, pt.Y + y2_, pt.X + C + x_m, pt.Y, 90)
            End If
            NewProject("TX2", "Data\" & "Template.dwg")
            ' The left bubble sits at x = -2600-980 = -3580 from pt, and the right bubble at 2600
            ' beyond x_m.
            Insert_Block1(0 - D - 980, y, "TX2", pt.X, pt.Y)
            Insert_Block1(D + x_m, y, "TX2", pt.X, pt.Y)
            'Viet text 2 ben
            Dim numCol As String = ToABCD(i, 1)
            ' The label centre is -2600-570-100+180 = -3090 from pt on the left and
            ' x_m+2600+410-100+180 = x_m+3090 on the right, which mirrors the two sides.
            AddtextMidCenter1(pt.X - D - 570 - 100 + 180, pt.Y + y, 300, numCol, "LA.TEXT", 0.7)
            AddtextMidCenter1(pt.X + D + 410 + x_m - 100 + 180, pt.Y + y, 300, numCol, "LA.TEXT", 0.7)
        Next
        ' Overall dimensions span 0..y_m on both sides, outside the spacing dimensions.
        AddDim_MB(pt.X - B, pt.Y, pt.X - B, pt.Y + y_m, pt.X - D, pt.Y, 90)
        AddDim_MB(pt.X + B + x_m, pt.Y, pt.X + B + x_m, pt.Y + y_m, pt.X + D + x_m, pt.Y, 90)

        'VE THEO PHUONG X
        Dim A1 As Integer = 1000
        Dim B1 As Integer = 800 + A1
        Dim C1 As Integer = 1600 + A1
        For i = 0 To Liv_X.Items.Count - 1
            Dim x As Integer = Liv_X.Items(i).SubItems(2).Text
            AddlineNetDut1(pt.X + x, pt.Y - A, pt.X + x, pt.Y + y_m + A, "LA.TRUC", 30)

            If i < Liv_X.Items.Count - 1 Then
                Dim x1_ As Decimal = Liv_X.Items(i).SubItems(2).Text
                Dim x2_ As Decimal = Liv_X.Items(i + 1).SubItems(2).Text
                AddDim_MB(pt.X + x1_, pt.Y - A1, pt.X + x2_, pt.Y - A1, pt.X, pt.Y - B1, 0)
                AddDim_MB(pt.X + x1_, pt.Y + A1 + y_m, pt.X + x2_, pt.Y + A1 + y_m, pt.X, pt.Y + B1 + y_m, 0)
            End If
            NewProject("TY2", "Data\" & "Template.dwg")
            ' Bubbles sit 2600 below pt and at 980+y_m+2600 above it.
            Insert_Block1(x, -C1, "TY2", pt.X, pt.Y)
            Insert_Block1(x, 980 + y_m + C1, "TY2", pt.X, pt.Y)
            Dim numCol As String = (i + 1).ToString
            ' Labels are centred at -2600-610+120 = -3090 below pt and at y_m+310+2600+180 =
            ' y_m+3090 above it.
            AddtextMidCenter1(pt.X + x, pt.Y - C1 - 610 + 120, 300, numCol, "LA.TEXT", 0.7)
            AddtextMidCenter1(pt.X + x, pt.Y + 310 + y_m + C1 + 180, 300, numCol, "LA.TEXT", 0.7)
        Next
        AddDim_MB(pt.X, pt.Y - A1, pt.X + x_m, pt.Y - A1, pt.X, pt.Y - C1, 0)
        AddDim_MB(pt.X, pt.Y + A1 + y_m, pt.X + x_m, pt.Y + A1 + y_m, pt.X, pt.Y + C1 + y_m, 0)
    End Sub
    ''' <summary>
    ''' Picks points in the drawing and collects their Y coordinates, rounded to whole units, as
    ''' distinct axes in the 1-based Beam_DIM_Axis_List, whose index 0 is unused. Example: picks at
    ''' Y 0.4, 3000.2 and 2999.8 round to 0, 3000, 3000, which leaves two axes. If SYS_GET_OUT is
    ''' set after picking, nothing is changed. The form is shown again on every path.
    ''' </summary>
    Private Sub btn_lay_cao_do_cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_lay_cao_do_cot.Click
        Dim PList As New ArrayList
        SYS_GET_OUT = False
        Me.Hide()
        PList = Get_Point_Array("Chọn các điểm là các trục: ")
        If (SYS_GET_OUT) Then
        ElseIf (PList.Count < 2) Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", 0 + 64, "Thông báo!")
        Else
            Beam_DIM_Axis_Num = 0
            For i = 1 To PList.Count Step 1
                Dim Point As Point3d = PList.Item(i - 1)
                Dim ToaDoY As Decimal = Math.Round(Point.Y)
                Dim ToaDoExist As Boolean = False
                ' A linear scan of the axes found so far drops duplicate rounded Y values.
                For j = 1 To Beam_DIM_Axis_Num Step 1
                    If (Beam_DIM_Axis_List(j) = ToaDoY) Then
                        ToaDoExist = True
                        Exit For
                    End If
                Next
                'Them toa do truc moi vao danh sach
                If (False = ToaDoExist) Then
                    Beam_DIM_Axis_Num += 1
                    ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = ToaDoY
                End If
            Next

            ' Beam_DIM_SUP_List is re-created without Preserve, so its old contents are discarded
            ' and its size matches the new axis count.
            ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

            Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
            Call Relist_Axis_H()
        End If

        Me.Show()
    End Sub
    ''' <summary>
    ''' Appends level rows from consecutive picked axes. If Liv_H is empty, it adds only the origin
    ''' row and the picked axes are ignored. Otherwise each pair adds a row with spacing
    ''' Int(Truc2-Truc1) and a coordinate equal to the running sum. Example: axes 0, 3000, 6600
    ''' after an origin row add spacing 3000 at coordinate 3000, then 3600 at 6600. Axes that are
    ''' not ascending produce negative spacings.
    ''' </summary>
    Private Sub Relist_Axis_H()
        With Liv_H
            If .Items.Count = 0 Then
                Dim lv As New ListViewItem(Liv_H.Items.Count + 1)
                lv.SubItems.Add(0)
                lv.SubItems.Add(0)
                Liv_H.Items.Add(lv)
            Else
                For i = 1 To Beam_DIM_Axis_Num - 1 Step 1
                    Dim Truc1 As Decimal = Beam_DIM_Axis_List(i)
                    Dim Truc2 As Decimal = Beam_DIM_Axis_List(i + 1)
                    Dim khoang_cach As Decimal = Int(Truc2 - Truc1)

                    Dim li As ListViewItem = New ListViewItem(Liv_H.Items.Count + 1)
                    li.SubItems.Add(khoang_cach)
                    Dim cao_do As Integer = 0
                    For ii As Integer = 0 To (Liv_H.Items.Count - 1)
                        cao_do += Liv_H.Items(ii).SubItems.Item(1).Text
                    Next
                    cao_do = CInt(cao_do + khoang_cach)
                    li.SubItems.Add(cao_do)
                    li.SubItems.Add(txt_X_Cot.Text)
                    li.SubItems.Add(txt_Y_Cot.Text)
                    li.SubItems.Add(txt_X1_Cot.Text)
                    li.SubItems.Add(txt_Y1_Cot.Text)
                    Liv_H.Items.Add(li)

                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds a level and then redraws the level preview in PictureBox2.
    ''' </summary>
    Private Sub btn_Them_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Them_tang.Click
        THEM_CAO_H()
        Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
    End Sub
    ''' <summary>
    ''' Writes the edited spacing into the focused row, and the size columns only if the row has all
    ''' seven columns. Coordinates from that row down are then rebuilt.
    ''' </summary>
    Private Sub btn_Sua_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sua_tang.Click
        If Liv_H.FocusedItem Is Nothing Then Exit Sub
        Dim i As Integer = Liv_H.FocusedItem.Index
        Liv_H.Items(i).SubItems(1).Text = txt_Cao_Cot.Text.Trim
        If Liv_H.Items(i).SubItems.Count > 6 Then
            Liv_H.Items(i).SubItems(3).Text = txt_X_Cot.Text.Trim
            Liv_H.Items(i).SubItems(4).Text = txt_Y_Cot.Text.Trim
            Liv_H.Items(i).SubItems(5).Text = txt_X1_Cot.Text.Trim
            Liv_H.Items(i).SubItems(6).Text = txt_Y1_Cot.Text.Trim
        End If
        UpdateRowIndex_H(i)
        Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
    End Sub
    ''' <summary>
    ''' After removal, the row that moves into nIndex and all rows after it are renumbered and
    ''' re-accumulated. Deleting the last row leaves nothing to update.
    ''' </summary>
    Private Sub btn_Xoa_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Xoa_tang.Click
        If Liv_H.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.OkOnly, "Thông báo!")
        Else
            If Liv_H.SelectedItems.Count > 0 Then
                Dim nIndex = Liv_H.SelectedIndices(0)
                Liv_H.Items.RemoveAt(nIndex)
                UpdateRowIndex_H(nIndex)
                Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
            Else
                MsgBox("Chọn trục cần xóa.", MsgBoxStyle.OkOnly, "Thông báo")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same scheme as THEM_TRUC_Y for levels. The origin row has three columns, and every later row
    ''' has seven, including four section sizes.
    ''' </summary>
    Public Sub THEM_CAO_H()
        txt_X_Cot.Enabled = False
        txt_Y_Cot.Enabled = False
        txt_X1_Cot.Enabled = False
        txt_Y1_Cot.Enabled = False

        If Liv_H.Items.Count = 0 Then
            Dim lv As New ListViewItem(Liv_H.Items.Count + 1)
            lv.SubItems.Add(0)
            lv.SubItems.Add(0)
            Liv_H.Items.Add(lv)
        Else
            If IsNumeric(txt_Cao_Cot.Text) Then
                Dim lv As New ListViewItem(Liv_H.Items.Count + 1)
                lv.SubItems.Add(txt_Cao_Cot.Text)
                Dim cao As Integer = 0
                For i As Integer = 0 To (Liv_H.Items.Count - 1)
                    cao += Liv_H.Items(i).SubItems.Item(1).Text
                Next
                cao += txt_Cao_Cot.Text
                lv.SubItems.Add(cao)
                lv.SubItems.Add(txt_X_Cot.Text)
                lv.SubItems.Add(txt_Y_Cot.Text)
                lv.SubItems.Add(txt_X1_Cot.Text)
                lv.SubItems.Add(txt_Y1_Cot.Text)
                Liv_H.Items.Add(lv)
            End If
        End If
    End Sub
    Private Sub Liv_H_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liv_H.SelectedIndexChanged
        Dim lvy As ListView = sender
        Dim nIndex As Integer = lvy.FocusedItem.Index
        If nIndex >= 0 Then
            txt_Cao_Cot.Text = lvy.Items(nIndex).SubItems(1).Text
            ' Only seven-column rows carry the four size fields, so the origin row leaves those
            ' boxes unchanged.
            If lvy.Items(nIndex).SubItems.Count > 6 Then
                txt_X_Cot.Text = lvy.Items(nIndex).SubItems(3).Text
                txt_Y_Cot.Text = lvy.Items(nIndex).SubItems(4).Text
                txt_X1_Cot.Text = lvy.Items(nIndex).SubItems(5).Text
                txt_Y1_Cot.Text = lvy.Items(nIndex).SubItems(6).Text
            End If
        End If
    End Sub
    'CAP NHAT LAI STT VA CAO DO MAT BANG
    Private Sub UpdateRowIndex_H(ByVal i As Integer)
        ' Works the same way as UpdateRowIndex_Y, but on Liv_H: each coordinate is its own spacing
        ' plus the previous row's coordinate, starting from index i.
        Dim cao1 As Decimal = 0
        Dim stt As Decimal = 0
        For Row As Integer = i To Liv_H.Items.Count - 1
            stt = Decimal.Parse(Liv_H.Items(Row).SubItems(1).Text)
            cao1 = 0
            If Row > 0 Then
                cao1 = Decimal.Parse(Liv_H.Items(Row - 1).SubItems(2).Text)
            End If
            Liv_H.Items(Row).SubItems(0).Text = (Row + 1)
            Liv_H.Items(Row).SubItems(2).Text = stt + cao1
        Next Row
    End Sub

    ''' <summary>
    ''' PictureBox2 panning uses the same mox, moy, m_D and mov as PictureBox1, so an offset set in
    ''' one preview carries over to the other.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub
    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        lb_pixel.Text = "Tọa độ: (" + (e.X - mox).ToString + " , " + (e.Y - moy).ToString + ")"
        If mov Then 'kéo chuột 
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X 'm_D: vi trí chuột lúc rời nút
            moy = e.Y - m_D.Y 'vị trí XY của đối tượng
            Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
        End If
    End Sub

    Private Sub PictureBox2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp
        mov = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
    End Sub
    ''' <summary>
    ''' The reset uses TrackBar1 and the size of PictureBox2, so it also changes the zoom step shown
    ''' for PictureBox1.
    ''' </summary>
    Private Sub PictureBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.DoubleClick
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        kkkkk = (Math.Min(PictureBox2.Width, PictureBox2.Height) - 150) * TrackBar1.Value
        Ve_hinh_cao_H(PictureBox2, Liv_X, Liv_Y, Liv_H)
    End Sub

End Class
