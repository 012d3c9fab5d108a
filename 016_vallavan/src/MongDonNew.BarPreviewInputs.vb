' Draws a live preview of bar positions on Pic1 and keeps the related input boxes in step as the
' user edits them. Edits to the bar-count boxes update maxsl and rr, then call
' Ve_Hinh_Thep_co_cot. That method first calls newbitmap(Pic1), splits each count into two
' opposite sides, and passes each side to Velop or Velop_Vertical, which paint circles of radius
' rr on g. Whichever count box has focus is drawn in blue and red instead of cadet blue and lime.
' The layout radio buttons fill the offset boxes through set_up_mong_don_nhanh and show one
' matching picture through An_hien_Anh_md.
Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints n circles of radius rr down a column whose left edge is x, filled with c1 and
    ''' outlined with c2. If n is zero or negative, nothing is drawn; a single circle is centred
    ''' vertically. CheckBox1 chooses between two spacing modes.
    ''' </summary>
    Sub Velop_Vertical(ByVal n As Integer, ByVal x As Integer, ByVal c1 As Color, ByVal c2 As Color)
        If CheckBox1.Checked = False Then
            If n > 0 Then
                If n > 1 Then
                    ' Unchecked mode spaces circle centres evenly between the margins. With Height
                    ' 220 and n = 3, d = 200 / 4 = 50, so the centres fall at y = 60, 110 and 160.
                    Dim d = (Pic1.Height - 20) / (n + 1)
                    For i = 1 To n
                        'Giải thuật ở file ve kieu de phòng bị triển khai
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            ' The rectangle's top is the centre minus rr, so the circle is centred
                            ' on 10 + i*d.
                            g.FillEllipse(br, New Rectangle(x, ((10 + i * d) - rr), 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, ((10 + i * d) - rr), 2 * rr, 2 * rr))
                        End Using
                    Next

                Else
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        Else
            If n > 0 Then
                If n > 1 Then
                    ' Checked mode places the first circle's top at 10 and the last circle's
                    ' bottom at Height − 10, sharing what is left as gaps. With Height 220, rr = 5
                    ' and n = 3, d = (200 − 30) / 2 = 85, so the tops fall at 10, 100 and 190.
                    Dim d = (Pic1.Height - 20 - (2 * rr * n)) / (n - 1)
                    For i = 0 To n - 1
                        'Giải thuật ở file ve kieu de phòng bị triển khai
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            g.FillEllipse(br, New Rectangle(x, (10 + i * (d + 2 * rr)), 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, (10 + i * (d + 2 * rr)), 2 * rr, 2 * rr))
                        End Using
                    Next

                Else
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Redraws the whole preview: it first calls newbitmap, then sets the radius (in auto mode),
    ''' then draws the Cx bars and the Cy bars.
    ''' </summary>
    Sub Ve_Hinh_Thep_co_cot()

        newbitmap(Pic1)
        If maxsl > 0 Then
            If CheckBox2.Checked = True Then 'neu chon auto

                ' In auto mode (CheckBox2), the radius stays 5 while there is room. With a shorter
                ' side of 220 and maxsl = 5, 200 / 10 = 20 > 10, so rr = 5. With maxsl = 20, 200 /
                ' 40 = 5, so rr = 200 / 40 − 2 = 3.
                If (Math.Min(Pic1.Height, Pic1.Width) - 20) / (2 * maxsl) > 10 Then
                    rr = 5
                Else
                    rr = CInt(Math.Min(Pic1.Height, Pic1.Width) - 20) / (maxsl + 20) - 2
                    ' Keeps the circles visible when the rounded radius comes out as 0 or less.
                    If rr < 1 Then
                        rr = 1
                    End If
                End If
            End If
        End If

        ' Each count is drawn inside its own Try, so non-numeric Cx text skips only the Cx circles
        ' and the Cy circles are still drawn.
        Try
            Dim a1 As Double
            Dim a2 As Double

            If CInt(txt_SL_Thep_Cx.Text) > 0 Then
                If CInt(txt_SL_Thep_Cx.Text) Mod 2 = 0 Then
                    ' An even count is split equally between the two sides. An odd count gives the
                    ' extra bar to the first side: 5 becomes a1 = 3 and a2 = 2.
                    a1 = (CInt(txt_SL_Thep_Cx.Text) / 2)
                    a2 = a1
                Else
                    a1 = (CInt(txt_SL_Thep_Cx.Text) / 2 + 0.5)
                    a2 = a1 - 1
                End If
                'Ve nhung cai khac truoc khi ve cap nhat cai formload xong
                If txt_SL_Thep_Cx.Focused = True Then
                    ' Highlight colours show while this count box has focus, which is why the
                    ' GotFocus handler calls this method again.
                    Velop(a1, 10, Color.Blue, Color.Red)
                    ' The second side sits 10 px above the bottom edge; the row's top is offset by
                    ' the circle diameter 2*rr.
                    Velop(a2, (Pic1.Height - 10 - (2 * rr)), Color.Blue, Color.Red)
                Else
                    Velop(a1, 10, Color.CadetBlue, Color.Lime)
                    Velop(a2, (Pic1.Height - 10 - (2 * rr)), Color.CadetBlue, Color.Lime)
                End If
            End If
        Catch

        End Try

        Try
            Dim a As Integer
            '--------------------Veco			
            Dim a3 As Integer
            Dim a4 As Integer
            a = CInt(txt_SL_Thep_Cy.Text)
            If a > 0 Then
                If a Mod 2 = 0 Then
                    a3 = CInt(a / 2)
                    a4 = a3
                Else
                    ' For odd a, a/2 + 0.5 is a whole number, so CInt does not round: 7 gives a3 =
                    ' 4 and a4 = 3.
                    a3 = CInt(a / 2 + 0.5)
                    a4 = a3 - 1
                End If
                If txt_SL_Thep_Cy.Focused = True Then
                    Velop_Vertical(a3, 10, Color.Blue, Color.Red)
                    ' The second Cy column's left edge is placed 10 px plus one diameter in from
                    ' the right edge.
                    Velop_Vertical(a4, (Pic1.Width - 10 - (2 * rr)), Color.Blue, Color.Red)
                Else
                    Velop_Vertical(a3, 10, Color.CadetBlue, Color.Lime)
                    Velop_Vertical(a4, (Pic1.Width - 10 - (2 * rr)), Color.CadetBlue, Color.Lime)
                End If
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' A change to either column-size box recalculates HamLuong and refills the offset boxes.
    ''' </summary>
    Private Sub txt_Xcot_TextChanged(sender As Object, e As EventArgs) Handles txt_Xcot.TextChanged
        HamLuong()
        set_up_mong_don_nhanh()
    End Sub

    Private Sub txt_Ycot_TextChanged(sender As Object, e As EventArgs) Handles txt_Ycot.TextChanged
        HamLuong()
        set_up_mong_don_nhanh()
    End Sub


    Private Sub txt_DK_Thep_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_DK_Thep.SelectedIndexChanged
        HamLuong()
    End Sub

    ''' <summary>
    ''' Shared by three boxes; redrawing on focus lets the newly focused count box be painted in
    ''' highlight colours.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx_GotFocus(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.GotFocus, txt_SL_Thep_Cy.GotFocus, txtdktruc.GotFocus
        Ve_Hinh_Thep_co_cot()
        HamLuong()
    End Sub

    Private Sub txt_SL_Thep_Cx_TextChanged(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.TextChanged
        HamLuong()
        Try
            ' maxsl takes the larger of the two counts for the auto radius. If either box is not
            ' an integer, the old maxsl is kept.
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx.Text), CInt(txt_SL_Thep_Cy.Text))
        Catch

        End Try
        Ve_Hinh_Thep_co_cot()

        txtSLCx1.Text = txt_SL_Thep_Cx.Text
        txtSLCy1.Text = txt_SL_Thep_Cy.Text

        ' In auto mode the diameter box is locked. Otherwise rr is taken as half the typed
        ' diameter; if the text does not parse, rr is left unchanged.
        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True

            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch ex As Exception

            End Try
        End If

        Dim value As Integer
        If Integer.TryParse(txt_SL_Thep_Cx.Text, value) Then
            ' Counts below 4 are replaced with 4, except 1, which is accepted; non-integer text
            ' also becomes 4.
            If value < 4 And value <> 1 Then
                ' Setting Text re-enters this handler at once. That nested pass sees 4 and calls
                ' Clear, which runs before the SetError below, so the message stays shown.
                txt_SL_Thep_Cx.Text = "4"
                ErrorProvider1.SetError(txt_SL_Thep_Cx, "Số lượng thép góc phải lớn hơn hoặc bằng 4.")
            Else
                ' ErrorProvider.Clear removes the errors from every control on this provider,
                ' including any error on the Cy box.
                ErrorProvider1.Clear()
            End If
        Else
            txt_SL_Thep_Cx.Text = "4"
        End If
    End Sub

    Private Sub txt_SL_Thep_Cy_TextChanged(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cy.TextChanged
        HamLuong()
        Try
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx.Text), CInt(txt_SL_Thep_Cy.Text))
        Catch

        End Try
        Ve_Hinh_Thep_co_cot()

        txtSLCx1.Text = txt_SL_Thep_Cx.Text
        txtSLCy1.Text = txt_SL_Thep_Cy.Text

        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch ex As Exception

            End Try

        End If

        ' A blank Cy count becomes "0". As with Cx, the nested TextChanged pass clears errors
        ' before this SetError runs.
        If String.IsNullOrWhiteSpace(txt_SL_Thep_Cy.Text) Then
            txt_SL_Thep_Cy.Text = "0"
            ErrorProvider1.SetError(txt_SL_Thep_Cy, "Số lượng thép không được để trống (Không có nhập =0).")
        Else
            ErrorProvider1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Switches between automatic and typed radius, then redraws so the change shows at once.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch ex As Exception

            End Try
        End If
        Ve_Hinh_Thep_co_cot()


    End Sub

    ''' <summary>
    ''' Runs when focus leaves the Cx box: odd counts are flagged but kept, and non-numeric text is
    ''' ignored.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx_Validated(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.Validated
        If Not IsNumeric(txt_SL_Thep_Cx.Text) Then Exit Sub
        ' CDbl lets fractional text through, and 3.5 Mod 2 = 1.5, so it is flagged as well.
        If CDbl(txt_SL_Thep_Cx.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cx, "Số lượng thanh thép một phương theo Cx là số chẵn !")
        Else
            If CDbl(txt_SL_Thep_Cx.Text) Mod 2 = 0 Then
                ErrorProvider1.Clear()
            End If
        End If
    End Sub

    Private Sub txt_SL_Thep_Cy_Validated(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cy.Validated
        If Not IsNumeric(txt_SL_Thep_Cy.Text) Then Exit Sub
        If CDbl(txt_SL_Thep_Cy.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cy, "Số lượng thanh thép một phương theo Cy là số chẵn !")
        Else
            If CDbl(txt_SL_Thep_Cy.Text) Mod 2 = 0 Then
                ErrorProvider1.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckBox1 only changes the vertical spacing mode, so it just redraws.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        Ve_Hinh_Thep_co_cot()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the radio losing the check and the one gaining it, so a switch
    ''' runs these steps twice; the second pass sees the final state.
    ''' </summary>
    Private Sub rdo_Lech_Y_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_Y.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()

    End Sub

    Private Sub rdo_Lech_X_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_X.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()

    End Sub

    Private Sub rdo_Lech_X_Y_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_X_Y.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()

    End Sub

    Private Sub rdo_Dung_Tam_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Dung_Tam.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()

    End Sub
    ''' <summary>
    ''' Shows Pic1 and exactly one of the four pictures, matching the checked radio. If no radio is
    ''' checked, visibility is left as it was.
    ''' </summary>
    Sub An_hien_Anh_md()
        If rdo_Dung_Tam.Checked = True Then
            Pic1.Visible = True
            md_dung_tam.Visible = True
            md_lech_X.Visible = False
            md_lech_Y.Visible = False
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_X.Checked = True Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = True
            md_lech_Y.Visible = False
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_Y.Checked = True Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = False
            md_lech_Y.Visible = True
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_X_Y.Checked = True Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = False
            md_lech_Y.Visible = False
            md_lech_XY.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the footing and column sizes and writes the offsets for the chosen layout. Any
    ''' non-numeric size makes CDbl throw, and all four output boxes keep their old text.
    ''' </summary>
    Sub set_up_mong_don_nhanh()

        Try

            'Lay kich thuoc
            Dim Xm = CDbl(txt_Xmong.Text)
            Dim Ym = CDbl(txt_Ymong.Text)
            Dim Xco = CDbl(txt_Xccot.Text)
            Dim Yco = CDbl(txt_Yccot.Text)

            ' rdo_Lech_X zeroes the X values and centres Y. With Ym = 2000 and Yco = 400, Ycc =
            ' 1000 and Y1 = 800.
            If rdo_Lech_X.Checked = True Then
                txt_Xcc.Text = 0
                txt_Ycc.Text = Ym / 2
                txt_X1.Text = 0
                txt_Y1.Text = (Ym - Yco) / 2
            ElseIf rdo_Lech_Y.Checked = True Then
                txt_Xcc.Text = Xm / 2
                txt_Ycc.Text = 0
                txt_X1.Text = (Xm - Xco) / 2
                txt_Y1.Text = 0
            ElseIf rdo_Lech_X_Y.Checked = True Then
                txt_Xcc.Text = 0
                txt_Ycc.Text = 0
                txt_X1.Text = 0
                txt_Y1.Text = 0
            ElseIf rdo_Dung_Tam.Checked = True Then
                ' Centred layout: with Xm = 2000 and Xco = 400, Xcc = 1000 and X1 = 800; Y follows
                ' the same rule.
                txt_Xcc.Text = Xm / 2
                txt_Ycc.Text = Ym / 2
                txt_X1.Text = (Xm - Xco) / 2
                txt_Y1.Text = (Ym - Yco) / 2
            End If
        Catch ex As System.Exception

        End Try
    End Sub


End Class
