' Maintains the storey table Liv_H on the form and draws a pannable preview of the grid axes and
' levels in PictureBox2. Rows come from two sources: Y values of points picked in AutoCAD, reduced
' to unique rounded values in Beam_DIM_Axis_List, or heights typed into txt_Cao_Cot. Each full row
' holds a number, a storey height, a cumulative level and four coordinate texts. The edit and
' delete buttons call UpdateRowIndex_H to renumber rows and recompute levels from the changed row
' down, and the add, edit and delete buttons then call Main1 to repaint. Main1 scales the last
' Liv_X axis position and the last Liv_H level to fit the picture box using k and the shared pan
' offsets mox and moy, which the mouse handlers change.
Imports System
Imports System.Linq.Enumerable
Imports System.Collections
Imports ClsExcel = Microsoft.Office.Interop.Excel

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

#Region "Nhập tọa độ cột"
    ''' <summary>
    ''' Turns points picked in the drawing into a 1-based list of distinct rounded Y values, then
    ''' appends storey rows built from the gaps between consecutive values.
    ''' </summary>
    Private Sub btn_lay_cao_do_cot_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_lay_cao_do_cot.Click
        Dim arrPoint As New ArrayList
        Dim i As Integer
        SYS_GET_OUT = False
        ' The form is hidden so the user can pick in the drawing, and every exit path below shows
        ' it again.
        Call Me.Hide()

        arrPoint = Get_Point_Array("Chọn các điểm là các trục: ")

        ' SYS_GET_OUT is cleared beforehand and checked after picking, so a cancelled selection
        ' returns without touching the axis list.
        If SYS_GET_OUT = True Then
            Call Me.Show()
            Exit Sub
        End If

        If arrPoint.Count < 2 Then

            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            Call Me.Show()
            Exit Sub
        End If
        ' The list restarts from 1, and index 0 of Beam_DIM_Axis_List is never written. Duplicates
        ' are judged after rounding, so Y values 0.4, 3000.2 and 2999.6 round to 0, 3000 and 3000,
        ' the second 3000 is skipped, and the count ends at 2.
        Beam_DIM_Axis_Num = 0

        For i = 1 To arrPoint.Count
            Dim pnt As Point3d = arrPoint(i - 1)
            Dim pnt_Val As Decimal = Math.Round(pnt.Y)
            Dim b_KT As Boolean = False
            For j As Integer = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(j) = pnt_Val Then
                    b_KT = True
                    Exit For
                End If
            Next
            If b_KT = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ' ReDim Preserve grows the array one slot per new value so indices 1 to
                ' Beam_DIM_Axis_Num stay filled.
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = pnt_Val
            End If

        Next

        'Them dong cao trong listview

        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
        ' Relist_Axis_H reads consecutive entries of Beam_DIM_Axis_List, so this call must come
        ' first to put the list in its final order.
        Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        Call Relist_Axis_H()
        Call Me.Show()
    End Sub
#End Region
#Region "Lua chon cap va xoa cap"

    ''Thêm tầng
    Private Sub Relist_Axis_H()
        ' When the table is empty, this adds only a base row with height 0 and level 0 and ignores
        ' the picked values. Otherwise it appends one row per gap between consecutive axis values.
        With Liv_H
            If Liv_H.Items.Count = 0 Then
                Dim Lvi1 As New ListViewItem(CStr(Liv_H.Items.Count + 1))
                Lvi1.SubItems.Add(CStr(0))
                Lvi1.SubItems.Add(CStr(0))
                Liv_H.Items.Add(Lvi1)
            Else
                For i As Integer = 1 To Beam_DIM_Axis_Num - 1
                    Dim z_Left As Decimal = Beam_DIM_Axis_List(i)
                    Dim z_Right As Decimal = Beam_DIM_Axis_List(i + 1)
                    ' Int takes the floor of the gap, so values 0, 3000 and 6500 give heights 3000
                    ' and 3500.
                    Dim Delta_Z As Decimal = Int(z_Right - z_Left)
                    Dim Lvi1 As New ListViewItem(CStr(Liv_H.Items.Count + 1))
                    Lvi1.SubItems.Add(CStr(Delta_Z))
                    Dim toadosan As Decimal
                    toadosan = 0
                    ' The level is recomputed by summing every existing height rather than reading
                    ' the previous row's level. After a base row 0/0, the rows above get levels
                    ' 3000 and 6500.
                    For iRow As Integer = 0 To Liv_H.Items.Count - 1
                        toadosan = toadosan + CDbl(Liv_H.Items(iRow).SubItems(1).Text)
                    Next
                    toadosan = toadosan + Delta_Z
                    Lvi1.SubItems.Add(CStr(toadosan))
                    Lvi1.SubItems.Add(txt_X_Cot.Text)
                    Lvi1.SubItems.Add(txt_Y_Cot.Text)
                    Lvi1.SubItems.Add(txt_X1_Cot.Text)
                    Lvi1.SubItems.Add(txt_Y1_Cot.Text)
                    Liv_H.Items.Add(Lvi1)
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds one row from the text box and then repaints. Nothing changes if the table already has
    ''' rows and the height is not numeric.
    ''' </summary>
    Private Sub btn_Them_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Them_tang.Click
        Call THEM_CAO_H()
        Call Main1()
    End Sub
    ''' <summary>
    ''' Only the focused row is edited, and the new height must parse as a Decimal. Coordinates are
    ''' written back only to rows with seven columns, so a base row keeps just its height.
    ''' </summary>
    Private Sub btn_Sua_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sua_tang.Click
        Dim vitri As Integer
        If Liv_H.FocusedItem Is Nothing Then Exit Sub
        Dim cao As Decimal
        If Not Decimal.TryParse(txt_Cao_Cot.Text.Trim, cao) Then Exit Sub
        vitri = Liv_H.FocusedItem.Index

        Liv_H.Items(vitri).SubItems(1).Text = txt_Cao_Cot.Text.Trim
        If Liv_H.Items(vitri).SubItems.Count > 6 Then
            Liv_H.Items(vitri).SubItems(3).Text = txt_X_Cot.Text.Trim
            Liv_H.Items(vitri).SubItems(4).Text = txt_Y_Cot.Text.Trim
            Liv_H.Items(vitri).SubItems(5).Text = txt_X1_Cot.Text.Trim
            Liv_H.Items(vitri).SubItems(6).Text = txt_Y1_Cot.Text.Trim
        End If

        ' Levels and numbers are recomputed from the edited row to the end, because every later
        ' level depends on this height.
        Call UpdateRowIndex_H(vitri)
        Call Main1()
    End Sub
    Private Sub btn_Xoa_tang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Xoa_tang.Click
        If Liv_H.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.OkOnly, "Thông báo!")
            Exit Sub
        End If
        If Liv_H.SelectedItems.Count <= 0 Then
            MsgBox("Chọn trục cần xóa.", MsgBoxStyle.OkOnly, "Thông báo")
            Exit Sub
        End If
        If Liv_H.SelectedItems.Count > 0 Then
            ' Removes only the first selected row, then renumbers and recomputes levels from the
            ' position it left. If that was the last row, nothing is left to recompute.
            Dim indexTarget As Integer = Liv_H.SelectedIndices(0)
            Liv_H.Items.RemoveAt(indexTarget)
            Call UpdateRowIndex_H(indexTarget)
            Call Main1()
        End If
    End Sub
    ''' <summary>
    ''' The four coordinate boxes are disabled on every call. A base row has only three columns,
    ''' number, height 0 and level 0, while later rows get the typed height, its cumulative level
    ''' and the four coordinate texts.
    ''' </summary>
    Public Sub THEM_CAO_H()
        txt_X_Cot.Enabled = False
        txt_Y_Cot.Enabled = False
        txt_X1_Cot.Enabled = False
        txt_Y1_Cot.Enabled = False

        If Liv_H.Items.Count = 0 Then
            Dim Lvi1 As New ListViewItem(CStr(Liv_H.Items.Count + 1))
            Lvi1.SubItems.Add(CStr(0))
            Lvi1.SubItems.Add(CStr(0))
            Liv_H.Items.Add(Lvi1)

        Else
            If IsNumeric(txt_Cao_Cot.Text) Then
                Dim Lvi1 As New ListViewItem(CStr(Liv_H.Items.Count + 1))
                Lvi1.SubItems.Add(txt_Cao_Cot.Text)
                ' The level is the sum of all existing heights plus the new one.
                ' Existing heights 0 and 1.5 plus a new 1.5 give 3.
                Dim toadosan As Decimal
                toadosan = 0
                For iRow As Integer = 0 To Liv_H.Items.Count - 1
                    toadosan = toadosan + CDbl(Liv_H.Items(iRow).SubItems(1).Text)
                Next
                toadosan = toadosan + CDbl(txt_Cao_Cot.Text)
                Lvi1.SubItems.Add(CStr(toadosan))
                Lvi1.SubItems.Add(txt_X_Cot.Text)
                Lvi1.SubItems.Add(txt_Y_Cot.Text)
                Lvi1.SubItems.Add(txt_X1_Cot.Text)
                Lvi1.SubItems.Add(txt_Y1_Cot.Text)
                Liv_H.Items.Add(Lvi1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the focused row back into the edit boxes. For a three-column base row, the coordinate
    ''' boxes keep whatever they held before.
    ''' </summary>
    Private Sub Liv_H_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liv_H.SelectedIndexChanged
        Dim lst As ListView = CType(sender, ListView)
        If lst.FocusedItem Is Nothing Then Exit Sub
        Dim STT1 As Integer = lst.FocusedItem.Index

        If STT1 >= 0 Then
            txt_Cao_Cot.Text = lst.Items(STT1).SubItems(1).Text
            If lst.Items(STT1).SubItems.Count > 6 Then
                txt_X_Cot.Text = lst.Items(STT1).SubItems(3).Text
                txt_Y_Cot.Text = lst.Items(STT1).SubItems(4).Text
                txt_X1_Cot.Text = lst.Items(STT1).SubItems(5).Text
                txt_Y1_Cot.Text = lst.Items(STT1).SubItems(6).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each row's level is its own height plus the previous row's stored level, so rows before i
    ''' must already be correct. With heights 0, 3000 and 3500 starting at 0, the levels become 0,
    ''' 3000 and 6500.
    ''' </summary>
    Private Sub UpdateRowIndex_H(ByVal i As Integer)
        For j As Integer = i To Liv_H.Items.Count - 1
            Dim delta_cao As Decimal = Decimal.Parse(Liv_H.Items(j).SubItems(1).Text)
            Dim Cao_do_san As Decimal = 0
            If j > 0 Then
                Cao_do_san = Decimal.Parse(Liv_H.Items(j - 1).SubItems(2).Text)
            End If
            Liv_H.Items(j).SubItems(0).Text = CStr(j + 1)
            Liv_H.Items(j).SubItems(2).Text = CStr(delta_cao + Cao_do_san)
        Next
    End Sub
#End Region
#Region "Start Main1"
    Sub Main1()
        Try
            ' newbtimap and the field g provide the drawing surface, and the whole picture is
            ' cleared to black on every repaint.
            Call newbtimap(PictureBox2)
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox2.Width, PictureBox2.Height)


            Dim w As Integer
            Dim h As Integer

            Dim MaxX As Double
            Try
                ' The last Liv_X row is taken as the largest axis position. An empty list makes
                ' the index -1 and throws, so 3000 is used instead. MaxY below works the same way
                ' with the last level.
                MaxX = Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text
            Catch ex As System.Exception
                MaxX = 3000
            End Try

            Dim MaxY As Double
            Try
                MaxY = Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text
            Catch ex As System.Exception
                MaxY = 3000
            End Try


            ' One scale serves both directions so proportions are kept. In a 600x450 box with
            ' TrackBar1 at 1, k is 300; with MaxX 6000 and MaxY 9000, u is 1/30, so w is 200 and h
            ' is 300.
            u = k / Math.Max(MaxX, MaxY) 'Ti le ban ve (So pixel tren 1m2)
            w = MaxX * u 'Do dai binh phong theo pixel
            h = MaxY * u 'Do cao binh phong theo pixel

            'Ve Hinh chu nhat toi da
            Leftalg = (PictureBox2.Width - w) / 2
            ' Leftalg and Topalg center the frame, so in that example Leftalg is 200. Height minus
            ' Topalg equals Topalg plus h, which is the frame's bottom edge where level 0 is
            ' drawn.
            Topalg = (PictureBox2.Height - h) / 2
            g.DrawRectangle(New Pen(Color.YellowGreen, 1), Leftalg + mox, Topalg + moy, w, h)

            've ten truc va toa do
            '--- tao mui ten
            Dim p10 As New Pen(Color.CadetBlue, 1)
            p10.EndCap = LineCap.ArrowAnchor

            If Liv_X.Items.Count <= 0 Then GoTo DonVi
            For i As Integer = 0 To Liv_X.Items.Count - 1
                '--- Danh dau
                g.DrawLine(New Pen(Color.CadetBlue, 1), CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + moy, _
                           CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + 50 + moy)
                ' Each axis gets a full-height grid line plus a short tick from the bottom edge
                ' down 50 px.
                g.DrawLine(New Pen(Color.YellowGreen, 2), CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, (Topalg) + moy, _
                           CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + moy)
                '--- Theo Dõi toạ độ
                If (i < Liv_X.Items.Count - 1) Then
                    ' The same segment is drawn in both directions with an arrow-capped pen, so
                    ' both ends of the dimension line get an arrowhead. The pair is drawn 40 px
                    ' below the frame and skipped for the last axis.
                    g.DrawLine(p10, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + 40 + moy, _
                 CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + 40 + moy)
                    g.DrawLine(p10, CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + 40 + moy, _
                              CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - (Topalg) + 40 + moy)
                    'do dai nhip
                    g.DrawString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, _
                             CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + ((CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u - 5) - CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - 5)) - g.MeasureString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font).Width) / 2 + mox, PictureBox2.Height - (Topalg) + 40 - 14 + moy)
                End If
                '--- Vẽ cap tầng
                Dim lblwidth As Integer = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Width
                ' The bubble is a circle sized by the larger text dimension plus 4 px, so
                ' one-digit and multi-digit labels both fit.
                Dim lblheight As Integer = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Height
                g.DrawEllipse(New Pen(Color.YellowGreen, 1), CInt((Leftalg + Liv_X.Items(i).SubItems(2).Text * u) - (Math.Max(lblwidth, lblheight) + 4) / 2) + mox, PictureBox2.Height - (Topalg) + 53 + moy, Math.Max(lblwidth, lblheight) + 4, Math.Max(lblwidth, lblheight) + 4)
                g.DrawString(Liv_X.Items(i).Text, Liv_X.Font, Brushes.Cyan, CInt((Leftalg + Liv_X.Items(i).SubItems(2).Text * u) - (lblwidth / 2)) + mox, PictureBox2.Height - (Topalg) + 53 + ((Math.Max(lblwidth, lblheight) + 4 - lblheight) / 2) + moy)


            Next
DonVi:

            '--- Ve truc

            If Liv_H.Items.Count <= 0 Then GoTo DonVi2
            ' Levels map to y = Height - Topalg - level * u, so higher levels appear higher, and
            ' each line spans the frame width from Leftalg to Width - Leftalg.
            For i As Integer = 0 To Liv_H.Items.Count - 1
                '--- Danh dau
                g.DrawLine(New Pen(Color.CadetBlue, 1), Leftalg - 50 + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy, _
                           Leftalg + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy)
                g.DrawLine(New Pen(Color.YellowGreen, 2), Leftalg + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy, _
                           PictureBox2.Width - (Leftalg) + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy)
                '--- Theo Dõi toạ độ

                If (i < Liv_H.Items.Count - 1) Then
                    ' The vertical dimension between this level and the next sits 40 px left of
                    ' the frame, with arrowheads at both ends as for the axes.
                    g.DrawLine(p10, Leftalg - 40 + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy, _
                 Leftalg - 40 + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i + 1).SubItems(2).Text) * u) + moy)
                    g.DrawLine(p10, Leftalg - 40 + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i + 1).SubItems(2).Text) * u) + moy, _
                               Leftalg - 40 + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy)

                    'chieu cao tang

                    'rotate g and effect text
                    Dim strdemo As New StringFormat
                    ' DirectionVertical draws the storey height text vertically beside the
                    ' dimension line.
                    strdemo.FormatFlags = StringFormatFlags.DirectionVertical
                    g.DrawString(Liv_H.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, Leftalg - 40 + mox, _
                             CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + ((CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i + 1).SubItems(2).Text) * u) - CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u)) - g.MeasureString(Liv_H.Items(i + 1).SubItems(1).Text, Liv_H.Font).Width) / 2 + moy, strdemo)

                End If
                '--- Vẽ cap tầng
                Dim lblwidth As Integer = g.MeasureString(Liv_H.Items(i).Text, Liv_X.Font).Width
                Dim lblheight As Integer = g.MeasureString(Liv_H.Items(i).Text, Liv_X.Font).Height
                ' The bubble sits just left of the 50 px tick, and the "Tầng" label is placed a
                ' further 50 px left and 50 px up.
                g.DrawEllipse(New Pen(Color.YellowGreen, 1), Leftalg - 50 - 3 - (Math.Max(lblwidth, lblheight) + 4) + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u - (Math.Max(lblwidth, lblheight) + 4) / 2) + moy, Math.Max(lblwidth, lblheight) + 4, Math.Max(lblwidth, lblheight) + 4)
                g.DrawString(Liv_H.Items(i).Text, Liv_H.Font, Brushes.Cyan, Leftalg - 50 - 3 - (Math.Max(lblwidth, lblheight) + 4) + (((Math.Max(lblwidth, lblheight) + 4) - lblwidth) / 2) + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u - (Math.Max(lblwidth, lblheight) + 4) / 2) + ((((Math.Max(lblwidth, lblheight) + 4) - lblheight) / 2) + moy))
                g.DrawString("Tầng " & Liv_H.Items(i).Text, Liv_H.Font, Brushes.Cyan, Leftalg - 50 - 50 - 3 - (Math.Max(lblwidth, lblheight) + 4) + (((Math.Max(lblwidth, lblheight) + 4) - lblwidth) / 2) + mox, CInt(PictureBox2.Height - (Topalg) - CDbl(Liv_H.Items(i).SubItems(2).Text) * u - (Math.Max(lblwidth, lblheight) + 4) / 2) + ((((Math.Max(lblwidth, lblheight) + 4) - lblheight) / 2) + moy) - 50)
            Next
DonVi2:

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the cursor minus the current pan offset, so that during a drag mox and moy equal the
    ''' distance moved from the press point.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub
    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        ' The shown coordinate has the pan offset removed. The picture is redrawn only while the
        ' button is held.
        lb_pixel.Text = "Tọa độ: (" & (e.X - mox).ToString & " , " & (e.Y - moy).ToString & ")"
        If mov Then
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X
            moy = e.Y - m_D.Y
            Call Main1()
        End If
    End Sub
    ''' <summary>
    ''' Ends the drag and repaints once more at the final offset.
    ''' </summary>
    Private Sub PictureBox2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp
        mov = False
        Me.Cursor = Cursors.Default
        Call Main1()
    End Sub
#End Region
    ''' <summary>
    ''' Resets the pan and zoom. k becomes the smaller box side minus 150 times the track value, so
    ''' a 600x450 box gives k = 300.
    ''' </summary>
    Private Sub PictureBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.DoubleClick
        mox = 0
        moy = 0
        TrackBar1.Value = 1 'Chỉ nên set thế này thôi, k nên ReDraw(), ReDraw() chỉ để vẽ nhanh lại khi user thay đổi TrackBar
        k = (Math.Min(PictureBox2.Width, PictureBox2.Height) - 150) * TrackBar1.Value
        Call Main1()
    End Sub
End Class
