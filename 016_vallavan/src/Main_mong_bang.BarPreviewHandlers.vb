' Draws a preview of five rows of circles on PictureBox1 and wires the form's input events to that
' preview and to the drawing command. Each of five count boxes owns one row: two at the top, one
' in the middle and two at the bottom. When all five hold numbers, the largest count goes into
' maxsl, and Main1 uses it to size the shared radius r before drawing every row through Velop on
' the shared Graphics g. Text, focus and resize events all lead to Main1, which draws the row of
' the focused box in highlight colours. btnVe_Click reads the length, asks for an insertion point,
' then runs the two section routines in order.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places n circles of radius r with their tops at y, using 10-pixel side margins. Nothing is
    ''' drawn when n is zero or negative.
    ''' </summary>
    Sub Velop(ByVal n As Integer, ByVal y As Integer, ByVal focus As Boolean)
        If n > 0 Then
            Dim r2t As Double
            Dim r2 As Integer
            r2t = PictureBox1.Width - 10
            r2 = r2t / r
            If n > 1 Then
                Dim k2t As Double
                Dim k2 As Double
                k2t = PictureBox1.Width - 20 - 2 * r * n             'Bước thay đổi
                ' The gap is whatever width is left after the margins and circles, split over n-1
                ' spaces. For example, Width 58, r 4 and n 3 give (58-20-24)/2 = 7, so the circles
                ' sit at x 10, 25 and 40, and the last one ends at 48, which is 10 short of the
                ' right edge.
                k2 = k2t / (n - 1)
                For i As Integer = 0 To n - 1
                    If focus = False Then
                        ' Focused rows are filled blue with a red outline; other rows are cadet
                        ' blue with a lime outline.
                        g.FillEllipse(Brushes.CadetBlue, New Rectangle(10 + i * (k2 + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Lime, New Rectangle(10 + i * (k2 + 2 * r), y, 2 * r, 2 * r))
                    Else
                        g.FillEllipse(Brushes.Blue, New Rectangle(10 + i * (k2 + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Red, New Rectangle(10 + i * (k2 + 2 * r), y, 2 * r, 2 * r))
                    End If
                Next
            Else
                If focus = False Then
                    ' A single circle is centred horizontally instead of spaced.
                    g.FillEllipse(Brushes.CadetBlue, New Rectangle((PictureBox1.Width) / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Lime, New Rectangle((PictureBox1.Width) / 2 - r, y, 2 * r, 2 * r))
                Else
                    g.FillEllipse(Brushes.Blue, New Rectangle((PictureBox1.Width) / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Red, New Rectangle((PictureBox1.Width) / 2 - r, y, 2 * r, 2 * r))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resizes the preview for the screen DPI and recalculates r, then draws all five rows from top
    ''' to bottom.
    ''' </summary>
    Sub Main1()
        Dim gg As Graphics = Me.CreateGraphics()
        ' 96 DPI is the base, so at 144 DPI the box becomes 87 by 172.5 before assignment.
        Dim dpiConversionFactorX As Double = gg.DpiX / 96
        Dim dpiConversionFactorY As Double = gg.DpiY / 96
        gg.Dispose()
        PictureBox1.Width = 58 * dpiConversionFactorX
        PictureBox1.Height = 115 * dpiConversionFactorY
        newbitmap1(PictureBox1)
        If maxsl > 0 Then
            If CheckBox1.Checked Then
                ' The radius is chosen so that 2·maxsl circles fit in the smaller box side less
                ' 20, and it is capped at 10. With width 58 and maxsl 5 this gives 38/10 = 3.8, so
                ' r comes from 3.8 - 1, and it is never below 1. If the checkbox is off or maxsl
                ' is 0, r keeps its earlier value.
                If (Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) > 10 Then
                    r = 10
                Else
                    r = (Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) - 1          'Bán kính
                    If r < 1 Then
                        r = 1
                    End If
                End If
            End If
        End If
        Try
            ' Each row has its own empty Catch, so text that CInt cannot convert skips only that
            ' row.
            Velop(CInt(txtSL_3_1.Text), 10, txtSL_3_1.Focused)
        Catch
        End Try
        Try
            ' The second row starts one diameter plus 6 pixels below the first.
            Velop(CInt(txtSL_3_2.Text), 10 + 2 * r + 6, txtSL_3_2.Focused)
        Catch
        End Try
        Try
            Select Case CInt(txtSL_6.Text)
                Case 1
                    Velop(CInt(txtSL_6.Text), PictureBox1.Height / 2 - r, txtSL_6.Focused)
                Case Is > 1
                    ' With more than one middle circle, a line is drawn across their tops and two
                    ' short slanted ticks are drawn below the end circles.
                    g.DrawLine(Pens.OrangeRed, 10 + r, CInt(PictureBox1.Height / 2 - r), PictureBox1.Width - 10 - r, CInt(PictureBox1.Height / 2 - r))
                    g.DrawLine(Pens.OrangeRed, 10 + r - 1, CInt(PictureBox1.Height / 2 + r), 10 + r + 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    g.DrawLine(Pens.OrangeRed, PictureBox1.Width - 10 - r + 1, CInt(PictureBox1.Height / 2 + r), PictureBox1.Width - 10 - r - 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    Velop(CInt(txtSL_6.Text), PictureBox1.Height / 2 - r, txtSL_6.Focused)
            End Select
        Catch
        End Try
        Try
            ' The bottom two rows mirror the top two, measured up from the box height.
            Velop(CInt(txtSL_4_2.Text), PictureBox1.Height - 10 - 2 * r - 6 - 2 * r, txtSL_4_2.Focused)
        Catch
        End Try
        Try
            Velop(CInt(txtSL_4_1.Text), PictureBox1.Height - 10 - 2 * r, txtSL_4_1.Focused)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Starts from 0, so if every value is negative the result is 0, and Main1 then leaves r
    ''' unchanged.
    ''' </summary>
    Function Max5so(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer,
                    ByVal d As Integer, ByVal e As Integer)
        Dim max As Integer
        max = 0
        If a > max Then max = a
        If b > max Then max = b
        If c > max Then max = c
        If d > max Then max = d
        If e > max Then max = e
        Return max
    End Function

    Private Sub txtsllop1_TextChanged(sender As Object, e As EventArgs) Handles txtSL_3_2.TextChanged, txtSL_4_2.TextChanged, txtSL_4_1.TextChanged, txtSL_3_1.TextChanged, txtSL_6.TextChanged
        Try
            ' The redraw runs only when all five boxes are non-empty and numeric. If CInt
            ' overflows, the handler exits without redrawing.
            If txtSL_3_1.Text <> "" AndAlso IsNumeric(txtSL_3_1.Text) = True AndAlso txtSL_3_2.Text <> "" AndAlso IsNumeric(txtSL_3_2.Text) = True AndAlso txtSL_6.Text <> "" AndAlso IsNumeric(txtSL_6.Text) = True AndAlso txtSL_4_2.Text <> "" AndAlso IsNumeric(txtSL_4_2.Text) = True AndAlso txtSL_4_1.Text <> "" AndAlso IsNumeric(txtSL_4_1.Text) = True Then
                maxsl = Max5so(CInt(txtSL_3_1.Text), CInt(txtSL_3_2.Text), CInt(txtSL_6.Text), CInt(txtSL_4_2.Text), CInt(txtSL_4_1.Text))
                Main1()
            End If
        Catch
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the form takes focus from the text boxes, so the next redraw shows no highlighted
    ''' row.
    ''' </summary>
    Private Sub Form1_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        Me.Focus()
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Main1()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub txtdktruc_TextChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Redraws on focus so that the row of the newly focused box is shown highlighted.
    ''' </summary>
    Private Sub txtdktruc_GotFocus(sender As Object, e As EventArgs) Handles txtSL_3_2.GotFocus, txtSL_4_2.GotFocus, txtSL_4_1.GotFocus, txtSL_3_1.GotFocus, txtSL_6.GotFocus
        Main1()
    End Sub

    Private Sub R_lanhto_CheckedChanged(sender As Object, e As EventArgs) Handles R_mong_da.CheckedChanged
        hinh_anh_giang()
    End Sub

    Private Sub R_o_vang_CheckedChanged(sender As Object, e As EventArgs) Handles R_tuong_gach.CheckedChanged
        hinh_anh_giang()
    End Sub

    Private Sub txtSL1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtSL1.SelectedIndexChanged
        Dim so_thanh As Decimal = Val(txtSL1.Text)
        ' Counts 4 to 12 in even steps turn the option on, and 2 or 3 turn it off. Any other value
        ' leaves it as it was.
        If so_thanh = 4 Or so_thanh = 6 Or so_thanh = 8 Or so_thanh = 10 Or so_thanh = 12 Then
            cob_thep_BS.Checked = True
        ElseIf so_thanh = 2 Or so_thanh = 3 Then
            cob_thep_BS.Checked = False
        End If
    End Sub

    Private Sub Check_thep6_CheckedChanged(sender As Object, e As EventArgs) Handles cob_thep_BS.CheckedChanged
        If cob_thep_BS.Checked = False Then
            la6.Visible = False
            la66.Visible = False
            fa6.Visible = False
            fa66.Visible = False
            la7.Visible = False
            la77.Visible = False
            fa7.Visible = False
            fa77.Visible = False
            la777.Visible = False

        ElseIf cob_thep_BS.Checked = True Then
            la6.Visible = True
            la66.Visible = True
            fa6.Visible = True
            fa66.Visible = True
            la7.Visible = True
            la77.Visible = True
            fa7.Visible = True
            fa77.Visible = True
            la777.Visible = True
            ' These four values are rewritten every time the option is checked, which replaces
            ' whatever the user had typed.
            fa6.Text = 2
            fa66.Text = 14
            fa7.Text = 6
            fa77.Text = 400

        End If
    End Sub

    ''' <summary>
    ''' If neither radio button is checked, both pictures keep their current visibility.
    ''' </summary>
    Sub hinh_anh_giang()

        If R_mong_da.Checked = True Then
            Pic_mong_da.Visible = True
            Pic_tuong_gach.Visible = False

        ElseIf R_tuong_gach.Checked = True Then
            Pic_mong_da.Visible = False
            Pic_tuong_gach.Visible = True
        End If
    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        Dim a As New Active_main()
        ' When this check returns False, the Active_main dialog is shown modally and nothing is
        ' drawn.
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(a)
            Exit Sub
        End If
        If Liv_MB.Items.Count > 0 Then
            ' The length is parsed from the third column of the last list row. If the list is
            ' empty, only a message is shown and drawing still goes ahead with the previous Lm.
            Lm = Double.Parse(Liv_MB.Items.Item(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString)
            txtL.Text = Lm
        Else
            MsgBox("Chưa có thông tin chiều dài móng!", MsgBoxStyle.OkOnly, "Thông báo")
        End If
        ' The form is hidden so a point can be picked in the drawing, and it is shown again only
        ' if picking sets SYS_GET_OUT2.
        Me.Hide()
        ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt móng băng ..."})
        If SYS_GET_OUT2 = True Then
            Me.Show()
            Exit Sub
        End If
        ' The cross section is drawn before the longitudinal section, and both use the picked
        ' point in pt.
        MAT_CAT_NGANG()
        MAT_CAT_DOC_MB()

    End Sub

End Class
