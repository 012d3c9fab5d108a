' Keeps a list view of rows (Liv_MB) in step with two previews and their input boxes. Changes to
' the list, the four offset radio buttons, txt_Trai, txt_Phai or cob_dam_mep each build a new
' Ve_form_MongBang that redraws PicMB from the current rows. The second preview starts from the
' five SL text boxes: their values set maxsl, and Main1 sizes PictureBox1 for screen DPI. Main1
' then has newbitmap1 make a fresh bitmap and assign the shared field g, and calls Velop once per
' SL box. Velop and Drawdashdotline draw through g, so newbitmap1 must run before them. Checkbox
' handlers show or hide groups of inputs and write default counts, which fire the redraw again.
Imports System.Drawing.Drawing2D
Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared drawing surface for newbitmap1, Drawdashdotline and Velop. newbitmap1 disposes the
    ''' previous one before replacing it, so the others always draw on the bitmap created last.
    ''' </summary>
    Dim g As Graphics
    ''' <summary>
    ''' Largest of the five SL counts, written by the SL text-change handler. Main1 uses it to
    ''' shrink the circle size when CheckBox1 is checked.
    ''' </summary>
    Dim maxsl As Integer
    Dim algleft As Integer

    ''' <summary>
    ''' Empties the list and the preview. If an entry in SYS_LIST_MB has the name in txtTenCauKien,
    ''' its stored data and the matching SYS_LIST_CC items are cleared too. The input boxes then get
    ''' default values.
    ''' </summary>
    Private Sub btn_del_all_Click(sender As Object, e As EventArgs) Handles btn_del_all.Click
        Try
            ' Removes rows from the end so each RemoveAt index still points at an existing item as
            ' the rest shift down.
            For j = Liv_MB.Items.Count - 1 To 0 Step -1
                Liv_MB.Items.RemoveAt(j)
            Next
            ' A blank bitmap the size of the picture box replaces the drawing.
            PicMB.Image = New Bitmap(PicMB.Width, PicMB.Height)

            ' Matches on the exact name. If nothing matches, both module lists are left untouched.
            Dim ss11 = mdl_MongBangNew.SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = txtTenCauKien.Text)
            If ss11 IsNot Nothing Then
                ss11.DanhSachTruc.Clear()
                ' Removes every SYS_LIST_CC entry whose Ten_CC begins with the name plus "_CC".
                ' For example, the name "M1" removes "M1_CC1" and "M1_CC2".
                mdl_MongBangNew.SYS_LIST_CC.RemoveAll(Function(c) c.Ten_CC.StartsWith(txtTenCauKien.Text & "_CC"))
                If ss11.DanhSachCoCot IsNot Nothing Then
                    ss11.DanhSachCoCot.Clear()
                End If
                TrucHelper.HienThiDanhSach_CC(lib_cc)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ' These defaults run after the Try block, so they still apply when an AutoCAD runtime
        ' exception is caught. Any other exception type leaves the handler before reaching them.
        ' Setting txt_Trai and txt_Phai fires their TextChanged redraws.
        txt_L_phu.Text = 5000
        txt_RongXcc.Text = 440
        txt_RongYcc.Text = 300
        txt_CaoHcc.Text = 1000

        txt_MepTraiDenTim.Text = 220
        txt_Phai.Text = 700
        txt_Trai.Text = 700
        txt_TrucMB.Text = 1

    End Sub
    ''' <summary>
    ''' Copies the focused row into the input boxes. Subitem 0 goes to txt_TrucMB, 1 to txt_L_phu, 3
    ''' to txt_RongXcc, 4 to txt_MepTraiDenTim, 5 to txt_RongYcc and 6 to txt_CaoHcc. Subitem 2 is
    ''' not copied, and the row needs at least seven subitems.
    ''' </summary>
    Private Sub Liv_MB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_MB.SelectedIndexChanged
        Dim s As ListView = CType(sender, ListView)
        ' FocusedItem is Nothing when the list has no focused row, for example right after it was
        ' emptied.
        If s.FocusedItem Is Nothing Then Return
        Dim i As Integer = s.FocusedItem.Index
        If i >= 0 Then
            txt_TrucMB.Text = s.Items.Item(i).SubItems(0).Text
            txt_L_phu.Text = s.Items.Item(i).SubItems(1).Text
            txt_RongXcc.Text = s.Items.Item(i).SubItems(3).Text
            txt_MepTraiDenTim.Text = s.Items.Item(i).SubItems(4).Text
            txt_RongYcc.Text = s.Items.Item(i).SubItems(5).Text
            txt_CaoHcc.Text = s.Items.Item(i).SubItems(6).Text
        End If

    End Sub
    ''' <summary>
    ''' Hides the form while frm_MongBangS adds rows, then redraws PicMB and shows the form again.
    ''' The X button runs the same sequence, and the only difference is the Boolean passed to
    ''' THEM_TRUC_CAD_LV (False here, True there).
    ''' </summary>
    Private Sub btn_Get_dataY_Click(sender As Object, e As EventArgs) Handles btn_Get_dataY.Click
        Me.Hide()
        frm_MongBangS.THEM_TRUC_LV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, lib_cc)
        frm_MongBangS.THEM_TRUC_CAD_LV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, False)
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        Me.Show()
    End Sub
    Private Sub btn_Get_dataX_Click(sender As Object, e As EventArgs) Handles btn_Get_dataX.Click
        Me.Hide()
        frm_MongBangS.THEM_TRUC_LV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, lib_cc)
        frm_MongBangS.THEM_TRUC_CAD_LV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, True)
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        Me.Show()
    End Sub
    ''' <summary>
    ''' All four offset radio buttons share LechTam. It reads the current Checked states, so running
    ''' it for both the button turning off and the one turning on ends with the same result.
    ''' </summary>
    Private Sub Thong_thuong_CheckedChanged(sender As Object, e As EventArgs) Handles Thong_thuong.CheckedChanged
        LechTam()
    End Sub
    Private Sub Lech_PHAI1_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_PHAI1.CheckedChanged
        LechTam()
    End Sub
    Private Sub Lech_TRAI1_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_TRAI1.CheckedChanged
        LechTam()
    End Sub
    Private Sub Lech_2_ben_CheckedChanged(sender As Object, e As EventArgs) Handles Lech_2_ben.CheckedChanged
        LechTam()
    End Sub
    ''' <summary>
    ''' Sets column 4 of the first and last rows and the values of txt_Trai and txt_Phai from the
    ''' chosen offset option, then redraws. Right offset: last row column 4 equals column 3, first
    ''' row gets half of column 3, right box 0, left box 700. Left offset mirrors that. Both sides:
    ''' first row 0, last row equal to column 3, both boxes 0. Otherwise both rows get half and both
    ''' boxes get 700.
    ''' </summary>
    Sub LechTam()
        ' The index of the last row. With a single row, first and last are the same item, so the
        ' later assignment wins. For example, with right offset and column 3 = "440", column 4 is
        ' set to 440 and then overwritten with 220.
        Dim i As Integer = Liv_MB.Items.Count - 1
        ' Needs at least one row, and the first row needs five subitems. The last row is checked
        ' separately before each write.
        If Liv_MB.Items.Count < 1 OrElse Liv_MB.Items(0).SubItems.Count < 5 Then
            Return
        End If
        If Lech_PHAI1.Checked Then
            If Liv_MB.Items(i).SubItems.Count >= 5 Then
                Liv_MB.Items(i).SubItems(4).Text = Liv_MB.Items(i).SubItems(3).Text
            End If
            txt_Phai.Text = 0
            ' Val reads the leading number of the text. "440" gives 220, while text with no
            ' leading digits gives 0.
            Liv_MB.Items(0).SubItems(4).Text = Val(Liv_MB.Items(0).SubItems(3).Text) / 2
            txt_Trai.Text = 700

        ElseIf Lech_TRAI1.Checked Then
            Liv_MB.Items(0).SubItems(4).Text = "0"
            txt_Trai.Text = 0
            If Liv_MB.Items(i).SubItems.Count >= 5 Then
                Liv_MB.Items(i).SubItems(4).Text = Val(Liv_MB.Items(i).SubItems(3).Text) / 2
            End If
            txt_Phai.Text = 700

        ElseIf Lech_2_ben.Checked Then
            If Liv_MB.Items(i).SubItems.Count >= 5 Then
                Liv_MB.Items(i).SubItems(4).Text = Liv_MB.Items(i).SubItems(3).Text
            End If
            txt_Phai.Text = 0
            Liv_MB.Items(0).SubItems(4).Text = "0"
            txt_Trai.Text = 0
        Else
            If Liv_MB.Items(i).SubItems.Count >= 5 Then
                Liv_MB.Items(i).SubItems(4).Text = Val(Liv_MB.Items(i).SubItems(3).Text) / 2
            End If
            txt_Phai.Text = 700
            Liv_MB.Items(0).SubItems(4).Text = Val(Liv_MB.Items(0).SubItems(3).Text) / 2
            txt_Trai.Text = 700
        End If
        ' Covers the column changes. The box assignments above already triggered a redraw only
        ' when their text actually changed.
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    ''' <summary>
    ''' Redraws on every keystroke, including partial values while typing.
    ''' </summary>
    Private Sub txt_Trai_TextChanged(sender As Object, e As EventArgs) Handles txt_Trai.TextChanged
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)

    End Sub

    Private Sub txt_Phai_TextChanged(sender As Object, e As EventArgs) Handles txt_Phai.TextChanged
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    Private Sub PicMB_Click(sender As Object, e As EventArgs) Handles PicMB.Click

    End Sub

    Private Sub cob_dam_mep_CheckedChanged(sender As Object, e As EventArgs) Handles cob_dam_mep.CheckedChanged
        Dim mb As New Ve_form_MongBang
        mb.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub
    ''' <summary>
    ''' Makes a new bitmap the size of pic and points g at it. It then draws a dash-dot centre line
    ''' and a rounded outline inset 5 px from every edge. Any exception, such as a zero-size bitmap,
    ''' is swallowed, and the previous image stays.
    ''' </summary>
    Public Sub newbitmap1(pic As PictureBox)
        algleft = 5
        Try
            Dim bm As New Bitmap(pic.Width, pic.Height)
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bm)    'Lấy đối tượng đồ hoạ từ bitmap
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' The centre line runs from 5 px below the top to 5 px above the bottom, with a step
            ' of 15.4 px.
            Drawdashdotline(New Point(pic.Width / 2, 5), New Point(pic.Width / 2, pic.Height - 5), 15.4)
            ' These are the ends of the four straight edges. Each end is pulled in from its corner
            ' by x across or y down, so arcs can close the corners.
            Dim p(7) As Point
            p(0) = New Point(CInt(x + 5), 5)
            p(1) = New Point(CInt(pic.Width - x - 5), 5)
            p(2) = New Point(pic.Width - 5, CInt(y + 5))
            p(3) = New Point(CInt(pic.Width - 5), CInt(pic.Height - y - 5))
            p(4) = New Point(CInt(pic.Width - x - 5), CInt(pic.Height - 5))
            p(5) = New Point(CInt(x + 5), pic.Height - 5)
            p(6) = New Point(5, CInt(pic.Height - y - 5))
            p(7) = New Point(5, CInt(y + 5))

            g.DrawLine(Pens.OrangeRed, p(0), p(1))
            g.DrawLine(Pens.OrangeRed, p(2), p(3))
            g.DrawLine(Pens.OrangeRed, p(4), p(5))
            g.DrawLine(Pens.OrangeRed, p(6), p(7))
            ' Each corner arc sits in a 2*x by 2*y box touching that corner. The sweeps are
            ' 180–270° for top-left, 270–360° for top-right, 0–90° for bottom-right and 90–180°
            ' for bottom-left.
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)

            ' The picture box only shows the drawing once this line assigns the bitmap.
            pic.Image = bm

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Draws along the vertical line at p1.X. Each pass draws a dash of length d, then a 2 px dot 4
    ''' px past it, and shifts the next pass by an extra 10 px. With p1.Y = 5 and d = 15.4: dash
    ''' 5–20.4, dot 24.4–26.4, then dash 30.4–45.8. Dots stop once i reaches p2.Y − 7d.
    ''' </summary>
    Public Shadows Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim i As Double, da As Integer
        da = 0
        For i = p1.Y To p2.Y Step d
            g.DrawLine(Pens.DimGray, p1.X, CSng(i + 10 * da), p2.X, CSng(i + d + 10 * da))
            If i < p2.Y - d * 7 Then g.DrawLine(Pens.DimGray, p1.X, CSng(i + d + 10 * da + 4), p2.X, CSng(i + d + 10 * da + 6))
            da = da + 1
        Next
    End Sub
    ''' <summary>
    ''' Draws n circles of width 2*r, with their tops at height y, across PictureBox1 between 10 px
    ''' margins. With focus set they use blue fill and a red outline; otherwise CadetBlue fill and a
    ''' lime outline. When n ≤ 0, nothing is drawn.
    ''' </summary>
    Public Sub Velop(n As Integer, y As Integer, focus As Boolean)
        Dim algt As Integer
        If n > 0 Then
            algt = CInt((PictureBox1.Width - 10) / r)
            If n > 1 Then
                ' Gap between circles. For example, with width 84, r = 10 and n = 3: z = (84 − 20
                ' − 60) / 2 = 2. The left edges fall at 10, 32 and 54, and the last circle ends at
                ' 74 = 84 − 10.
                Dim z As Double = (PictureBox1.Width - 20 - 2 * r * n) / (n - 1)
                For i = 0 To n - 1
                    If focus = False Then
                        g.FillEllipse(Brushes.CadetBlue, New Rectangle(CInt(10 + i * (z + 2 * r)), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Lime, New Rectangle(CInt(10 + i * (z + 2 * r)), y, 2 * r, 2 * r))
                    Else
                        g.FillEllipse(Brushes.Blue, New Rectangle(CInt(10 + i * (z + 2 * r)), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Red, New Rectangle(CInt(10 + i * (z + 2 * r)), y, 2 * r, 2 * r))
                    End If
                Next
            Else
                ' A single circle is centred horizontally.
                If focus = False Then
                    g.FillEllipse(Brushes.CadetBlue, New Rectangle(CInt(PictureBox1.Width / 2 - r), y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Lime, New Rectangle(CInt(PictureBox1.Width / 2 - r), y, 2 * r, 2 * r))
                Else
                    g.FillEllipse(Brushes.Blue, New Rectangle(CInt(PictureBox1.Width / 2 - r), y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Red, New Rectangle(CInt(PictureBox1.Width / 2 - r), y, 2 * r, 2 * r))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the second preview. It scales the 84×151 base size by the DPI ratio to 96, so 120
    ''' DPI gives 105×189. It then draws the outline and the five rows of circles from top to
    ''' bottom: SL3, SL5, SL7 (centre), SL6 and SL4.
    ''' </summary>
    Public Sub Main1()
        Dim graph1 As Graphics = Me.CreateGraphics()
        Dim scrAlignX As Double = graph1.DpiX / 96
        Dim scrAlignY As Double = graph1.DpiY / 96
        graph1.Dispose()

        PictureBox1.Width = CInt(84 * scrAlignX)
        PictureBox1.Height = CInt(151 * scrAlignY)

        newbitmap1(PictureBox1)
        ' Shrinks the circles to fit when CheckBox1 is checked. With a smaller side of 84 and
        ' maxsl = 4: (84 − 20) / 8 = 8, which is not above 10, so r = 7. With maxsl = 2 the result
        ' is 16, so r = 10. The value never goes below 1.
        If maxsl > 0 Then
            If CheckBox1.Checked = True Then
                If (Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) > 10 Then
                    r = 10
                Else
                    r = CInt((Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) - 1)
                    If r < 1 Then
                        r = 1
                    End If
                End If
            End If
        End If
        ' Each row has its own Try, so non-numeric text in one box skips only that row.
        Try
            Velop(CInt(SL3.Text), 10, SL3.Focused)
        Catch
        End Try
        Try
            Velop(CInt(SL5.Text), CInt(10 + 2 * r + 6), SL5.Focused)
        Catch
        End Try
        Try
            ' A count of 1 draws one centred circle. Larger counts first draw a horizontal line
            ' through the middle and two short slanted ticks below its ends, then the circles.
            ' Zero or negative counts draw nothing.
            Select Case CInt(SL7.Text)
                Case 1
                    Velop(CInt(SL7.Text), CInt(PictureBox1.Height / 2 - r), SL7.Focused)
                Case Is > 1
                    g.DrawLine(Pens.OrangeRed, CInt(10 + r), CInt(PictureBox1.Height / 2 - r), CInt(PictureBox1.Width - 10 - r), CInt(PictureBox1.Height / 2 - r))
                    g.DrawLine(Pens.OrangeRed, CInt(10 + r - 1), CInt(PictureBox1.Height / 2 + r), CInt(10 + r + 5), CInt(PictureBox1.Height / 2 + r) + 5)
                    g.DrawLine(Pens.OrangeRed, CInt(PictureBox1.Width - 10 - r + 1), CInt(PictureBox1.Height / 2 + r), CInt(PictureBox1.Width - 10 - r - 5), CInt(PictureBox1.Height / 2 + r) + 5)

                    Velop(CInt(SL7.Text), CInt(PictureBox1.Height / 2 - r), SL7.Focused)
            End Select
        Catch
        End Try
        Try
            Velop(CInt(SL6.Text), CInt(PictureBox1.Height - 10 - 2 * r - 6 - 2 * r), SL6.Focused)

        Catch
        End Try
        Try
            Velop(CInt(SL4.Text), PictureBox1.Height - 10 - 2 * r, SL4.Focused)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns the largest argument, but never below 0, because max starts at 0. If all five are
    ''' negative, the result is 0.
    ''' </summary>
    Public Function Max5so(a As Integer, b As Integer, c As Integer, d As Integer, e As Integer)
        Dim max As Integer
        max = 0
        If a > max Then max = a
        If b > max Then max = b
        If c > max Then max = c
        If d > max Then max = d
        If e > max Then max = e
        Return max
    End Function
    Private Sub txtsllop1_TextChanged(sender As Object, e As EventArgs) Handles _
SL5.TextChanged,
    SL6.TextChanged, SL4.TextChanged, SL3.TextChanged, SL7.TextChanged
        ' Redraws only when all five boxes are numeric. IsNumeric accepts "2.5", and CInt then
        ' rounds it to 2. An overflowing value is swallowed by the Catch.
        Try
            If SL3.Text <> "" AndAlso IsNumeric(SL3.Text) AndAlso
SL5.Text <> "" AndAlso IsNumeric(SL5.Text) AndAlso
SL7.Text <> "" AndAlso IsNumeric(SL7.Text) AndAlso
SL6.Text <> "" AndAlso IsNumeric(SL6.Text) AndAlso
SL4.Text <> "" AndAlso IsNumeric(SL4.Text) Then
                maxsl = Max5so(CInt(SL3.Text), CInt(SL5.Text), CInt(SL7.Text), CInt(SL6.Text), CInt(SL4.Text))
                Main1()
            End If
        Catch
        End Try
    End Sub

    Private Sub Form1_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Resizing the form reruns Main1.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Main1()
    End Sub
    ''' <summary>
    ''' Redraws when an SL box gains focus, so that box's row is drawn with the focused colours.
    ''' </summary>
    Private Sub txtdktruc_GotFocus(sender As Object, e As EventArgs) Handles _
SL5.GotFocus, SL6.GotFocus, SL4.GotFocus, _
    SL3.GotFocus, SL7.GotFocus
        Main1()
    End Sub

    ''' <summary>
    ''' Shows or hides the SL5 group and sets its count to 2 or 0. The text change redraws the
    ''' preview, and a count of 0 leaves that row empty.
    ''' </summary>
    Private Sub COB_5_CheckedChanged(sender As Object, e As EventArgs) Handles COB_5.CheckedChanged
        If COB_5.Checked = True Then
            SL5.Show()
            Label23.Show()
            Fi5.Show()
            SL5.Text = 2
        Else
            SL5.Hide()
            Label23.Hide()
            Fi5.Hide()
            SL5.Text = 0
        End If
    End Sub

    Private Sub COB_6_CheckedChanged(sender As Object, e As EventArgs) Handles COB_6.CheckedChanged
        If COB_6.Checked = True Then
            SL6.Show()
            Label24.Show()
            Fi6.Show()
            SL6.Text = 2
        Else
            SL6.Hide()
            Label24.Hide()
            Fi6.Hide()
            SL6.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the SL7 group with its extra labels and inputs.
    ''' </summary>
    Private Sub COB_7_8_CheckedChanged(sender As Object, e As EventArgs) Handles COB_7_8.CheckedChanged
        If COB_7_8.Checked = True Then
            Label33.Show()
            SL7.Show()
            Label32.Show()
            Fi7.Show()
            Label36.Show()
            Label35.Show()
            Fi8.Show()
            Label34.Show()
            A8.Show()
            SL7.Text = 2
        Else
            Label33.Hide()
            SL7.Hide()
            Label32.Hide()
            Fi7.Hide()
            Label36.Hide()
            Label35.Hide()
            Fi8.Hide()
            Label34.Hide()
            A8.Hide()
            SL7.Text = 0
        End If
    End Sub
    ''' <summary>
    ''' All three share the same two steps: txt_B1 is updated first, then the matching picture is
    ''' shown.
    ''' </summary>
    Private Sub mc_thuong_CheckedChanged(sender As Object, e As EventArgs) Handles mc_thuong.CheckedChanged
        mong_lech_can()
        An_hien_MC_mong()
    End Sub
    Private Sub mc_lech_trai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_trai.CheckedChanged
        mong_lech_can()
        An_hien_MC_mong()
    End Sub
    Private Sub mc_lech_phai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_phai.CheckedChanged
        mong_lech_can()
        An_hien_MC_mong()
    End Sub
    ''' <summary>
    ''' For right offset, txt_B1 copies txtB and is locked. For left offset it is 0 and locked.
    ''' Otherwise it is 700 and editable again.
    ''' </summary>
    Sub mong_lech_can()
        If mc_lech_phai.Checked = True Then
            txt_B1.Text = txtB.Text
            txt_B1.Enabled = False
        ElseIf mc_lech_trai.Checked = True Then
            txt_B1.Text = 0
            txt_B1.Enabled = False
        Else
            txt_B1.Text = 700
            txt_B1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' PictureBox1 is visible in each case, plus exactly one of the three picture boxes. If no
    ''' option is checked, nothing changes.
    ''' </summary>
    Sub An_hien_MC_mong()
        If mc_thuong.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = True
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = False
        ElseIf mc_lech_trai.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = True
        ElseIf mc_lech_phai.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = True
            pic_mb_trai.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Applies the same show/hide and default counts as the COB_7_8, COB_6 and COB_5 handlers, in
    ''' that order. Each SL text assignment still raises TextChanged and can redraw.
    ''' </summary>
    Sub Checkbox_ok()
        ' Cốt thép-------------------------------------------
        '8------------------------------------------
        If COB_7_8.Checked = True Then
            Label33.Show()
            SL7.Show()
            Label32.Show()
            Fi7.Show()
            Label36.Show()
            Label35.Show()
            Fi8.Show()
            Label34.Show()
            A8.Show()
            SL7.Text = 2
        Else
            Label33.Hide()
            SL7.Hide()
            Label32.Hide()
            Fi7.Hide()
            Label36.Hide()
            Label35.Hide()
            Fi8.Hide()
            Label34.Hide()
            A8.Hide()
            SL7.Text = 0
        End If
        '6------------------------------------------
        If COB_6.Checked = True Then
            SL6.Show()
            Label24.Show()
            Fi6.Show()
            SL6.Text = 2
        Else
            SL6.Hide()
            Label24.Hide()
            Fi6.Hide()
            SL6.Text = 0
        End If
        '5------------------------------------------
        If COB_5.Checked = True Then
            SL5.Show()
            Label23.Show()
            Fi5.Show()
            SL5.Text = 2
        Else
            SL5.Hide()
            Label23.Hide()
            Fi5.Hide()
            SL5.Text = 0
        End If
    End Sub

End Class
