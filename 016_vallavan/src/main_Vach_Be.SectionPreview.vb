' Draws a scaled cross-section preview of a wall strip and the bands meeting it into a PictureBox,
' using the numbers typed into the form, and lays a mouse crosshair over that preview. newbitmap11
' reads the inputs and picks one of two outlines from cob_LOAI_VACH. It maps model coordinates to
' pixels with a separate scale per axis, draws onto a fresh bitmap through the shared field g, and
' then swaps that bitmap into the PictureBox. Drawdashdotline draws through the same g, so
' newbitmap11 must run first. The mouse handlers share lastMousePosition with the Paint handler,
' and an AutoCAD command opens the form modally.
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing.Imaging
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole preview on every call. Any exception is swallowed by the empty Catch, and
    ''' the PictureBox keeps showing its previous image.
    ''' </summary>
    Sub newbitmap11(ByVal pic1 As PictureBox)
        Try
            Dim bm As Bitmap = New Bitmap(pic1.Width, pic1.Height)
            ' g is a form field that outlives this call. The previous Graphics is disposed before
            ' g is pointed at the new bitmap, and g stays bound to bm afterwards for
            ' Drawdashdotline.
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bm)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim _Ten_V As String = txt_Ten_V.Text
            ' Val reads the leading number of the text and yields 0 for empty or non-numeric text,
            ' so a blank box sets its dimension to zero instead of failing.
            Dim L_V As Decimal = Val(txt_L_V.Text)
            Dim SL_V As Decimal = Val(txt_SL_V.Text)
            Dim CDN_V As Decimal = Val(txt_CDN_V.Text)
            Dim CDD_V As Decimal = Val(txt_CDD_V.Text)
            Dim H_NAP_V As Decimal = Val(txt_H_NAP_V.Text)
            Dim H_DAY_V As Decimal = Val(txt_H_DAY_V.Text)
            Dim B_THANH_V As Decimal = Val(txt_B_THANH_V.Text)
            Dim V_NAP_TRONG As Decimal = Val(txt_V_NAP_TRONG.Text)
            Dim V_NAP_NGOAI As Decimal = Val(txt_V_NAP_NGOAI.Text)
            Dim Mach_Ngung_tren As Decimal = Val(txt_Mach_Ngung_tren.Text)
            Dim V_DAY_TRONG As Decimal = Val(txt_V_DAY_TRONG.Text)
            Dim V_DAY_NGOAI As Decimal = Val(txt_V_DAY_NGOAI.Text)
            Dim TAI_DAY As Decimal = Val(txt_TAI_DAY.Text)
            Dim Mach_Ngung_duoi As Decimal = Val(txt_Mach_Ngung_duoi.Text)
            ' These reads convert the text directly instead of going through Val, so empty or
            ' non-numeric text raises an exception here and the preview is not redrawn.
            Dim Norlazo_Ve_V As Decimal = txt_Norlazo_Ve_V.Text
            Dim TY_LE_HINH As Decimal = txt_TY_LE_HINH.Text
            Dim cobFA1_V As Decimal = cob_FA1_V.Text
            Dim cobFA1_V_a As Decimal = cob_FA1_V_a.Text

            Dim cobFA2_V As Decimal = cob_FA2_V.Text
            Dim cobFA2_V_a As Decimal = cob_FA2_V_a.Text

            Dim cobFA3_V As Decimal = cob_FA3_V.Text

            Dim cobFA4_V_a As Decimal = cob_FA4_V_a.Text
            ' Fixed 700-unit band drawn on each side of the wall strip in the middle-wall outline.
            ' The horizontal extent to fit is therefore two bands plus B_THANH_V.
            Dim vd_L As Decimal = 700
            Dim ly As Integer = 30
            Dim lx As Integer = 30
            '+
            Dim _TONG_BE_MAT_NGOAI As Decimal = (2 * vd_L) + B_THANH_V
            '+
            Dim _Tong_BE_MAT_DUOI As Decimal = H_NAP_V + H_DAY_V + CDD_V
            Dim xx As Decimal = pic1.Width - lx
            Dim x2 As Decimal = _TONG_BE_MAT_NGOAI + lx
            ' Pixels are computed as (lx + x) * TY_LE_X, which puts x = _TONG_BE_MAT_NGOAI exactly
            ' at Width - lx. For example, Width 400 and B_THANH_V 200 give 1600 units and TY_LE_X
            ' = 370 / 1630 ≈ 0.227, so x = 0 lands near pixel 7 and x = 1600 at pixel 370. The
            ' axes are scaled separately, so the drawing stretches to fill the box.
            Dim TY_LE_X As Decimal = (xx / x2) * 1
            Dim yy As Decimal = pic1.Height - ly
            Dim y2 As Decimal = _Tong_BE_MAT_DUOI + ly

            ' Same mapping vertically. GDI+ y grows downward, so model y = 0 is the top of the
            ' drawing and the full height H_NAP_V + CDD_V + H_DAY_V lands at Height - ly.
            Dim TY_LE_Y As Decimal = (yy / y2) * 1

            ' Only the exact text "Vách giữa" selects the two-sided outline. Any other text,
            ' including an empty one, falls through to the Else outline.
            If cob_LOAI_VACH.Text = "Vách giữa" Then

                Dim x0 As Decimal = 0 + 0

                Dim y0 As Decimal = 0

                ' Traced clockwise from the top-left corner: a wall strip from x = vd_L to vd_L +
                ' B_THANH_V sits between a top band of depth H_NAP_V and a bottom band of depth
                ' H_DAY_V. Both bands span the full width, and the gap between them is CDD_V tall.
                Dim x1 As Decimal = (2 * vd_L) + B_THANH_V
                Dim y1 As Decimal = 0 + 0
                Dim x2_1 As Decimal = x1
                Dim y2_1 As Decimal = H_NAP_V
                ' Points 3-4, 5-6, 11-12 and 13-14 are chamfers with equal legs in model units
                ' where the wall meets a band. For example, V_NAP_TRONG 100 moves 100 along the
                ' band and 100 down the wall. A zero size makes the two points coincide.
                Dim x3 As Decimal = +vd_L + B_THANH_V + V_NAP_TRONG
                Dim y3 As Decimal = y2_1
                Dim x4 As Decimal = vd_L + B_THANH_V
                Dim y4 As Decimal = H_NAP_V + V_NAP_TRONG
                Dim x5 As Decimal = x4
                Dim y5 As Decimal = H_NAP_V + V_NAP_TRONG + (CDD_V - V_DAY_TRONG - V_NAP_TRONG)
                Dim x6 As Decimal = vd_L + B_THANH_V + V_DAY_TRONG
                Dim y6 As Decimal = H_NAP_V + CDD_V
                Dim x7 As Decimal = x1
                Dim y7 As Decimal = y6
                Dim x8 As Decimal = x1
                Dim y8 As Decimal = H_DAY_V + CDD_V + H_NAP_V
                Dim x9 As Decimal = x0
                Dim y9 As Decimal = y8
                Dim x10 As Decimal = x9
                Dim y10 As Decimal = y7
                Dim x11 As Decimal = vd_L - V_DAY_NGOAI
                Dim y11 As Decimal = y10
                Dim x12 As Decimal = vd_L
                Dim y12 As Decimal = H_NAP_V + CDD_V - V_DAY_NGOAI
                Dim x13 As Decimal = vd_L
                Dim y13 As Decimal = H_NAP_V + V_NAP_NGOAI
                Dim x14 As Decimal = vd_L - V_NAP_NGOAI
                Dim y14 As Decimal = y3
                Dim x15 As Decimal = x0
                Dim y15 As Decimal = y2_1

                ' Sixteen corners. Each model point is offset by the margin before scaling and
                ' narrowed to Integer when the Point is built.
                Dim Points(15) As Point
                Points(0) = New Point(((lx + x0)) * TY_LE_X, ((ly + y0)) * TY_LE_Y)
                Points(1) = New Point(((lx + x1)) * TY_LE_X, ((ly + y1)) * TY_LE_Y)
                Points(2) = New Point(((lx + x2_1)) * TY_LE_X, ((ly + y2_1)) * TY_LE_Y)
                Points(3) = New Point(((lx + x3)) * TY_LE_X, ((ly + y3)) * TY_LE_Y)
                Points(4) = New Point(((lx + x4)) * TY_LE_X, ((ly + y4)) * TY_LE_Y)
                Points(5) = New Point(((lx + x5)) * TY_LE_X, ((ly + y5)) * TY_LE_Y)
                Points(6) = New Point(((lx + x6)) * TY_LE_X, ((ly + y6)) * TY_LE_Y)
                Points(7) = New Point(((lx + x7)) * TY_LE_X, ((ly + y7)) * TY_LE_Y)
                Points(8) = New Point(((lx + x8)) * TY_LE_X, ((ly + y8)) * TY_LE_Y)
                Points(9) = New Point(((lx + x9)) * TY_LE_X, ((ly + y9)) * TY_LE_Y)
                Points(10) = New Point(((lx + x10)) * TY_LE_X, ((ly + y10)) * TY_LE_Y)
                Points(11) = New Point(((lx + x11)) * TY_LE_X, ((ly + y11)) * TY_LE_Y)
                Points(12) = New Point(((lx + x12)) * TY_LE_X, ((ly + y12)) * TY_LE_Y)
                Points(13) = New Point(((lx + x13)) * TY_LE_X, ((ly + y13)) * TY_LE_Y)
                Points(14) = New Point(((lx + x14)) * TY_LE_X, ((ly + y14)) * TY_LE_Y)
                Points(15) = New Point(((lx + x15)) * TY_LE_X, ((ly + y15)) * TY_LE_Y)

                Dim lineColor As Color = Color.Orange
                Dim lineColor1 As Color = Color.Silver
                ' Orange 5-px lines trace the section faces. The silver 2-px segments 1-2, 7-8,
                ' 9-10 and 15-0 lie on the outer left and right edges where the bands stop. Using
                ' disposes both pens afterwards.
                Using pen5 As New Pen(lineColor, 5), pen2 As New Pen(lineColor1, 2)
                    g.DrawLine(pen5, Points(0), Points(1))
                    g.DrawLine(pen2, Points(1), Points(2))
                    g.DrawLine(pen5, Points(2), Points(3))
                    g.DrawLine(pen5, Points(3), Points(4))
                    g.DrawLine(pen5, Points(4), Points(5))
                    g.DrawLine(pen5, Points(5), Points(6))
                    g.DrawLine(pen5, Points(6), Points(7))
                    g.DrawLine(pen2, Points(7), Points(8))
                    g.DrawLine(pen5, Points(8), Points(9))
                    g.DrawLine(pen2, Points(9), Points(10))
                    g.DrawLine(pen5, Points(10), Points(11))
                    g.DrawLine(pen5, Points(11), Points(12))
                    g.DrawLine(pen5, Points(12), Points(13))
                    g.DrawLine(pen5, Points(13), Points(14))
                    g.DrawLine(pen5, Points(14), Points(15))
                    g.DrawLine(pen2, Points(15), Points(0))
                End Using

                ' Redraws the chamfer segments in a green 3-px pen, only for sizes above zero, so
                ' an absent chamfer leaves no mark.
                If chb_THEP_VAT_GOC.Checked Then
                    Dim gocB_THANH_VCol As New Pen(Color.FromArgb(80, 220, 160), 3)
                    If V_NAP_TRONG > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(3), Points(4))
                    End If
                    If V_DAY_TRONG > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(5), Points(6))
                    End If
                    If V_NAP_NGOAI > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(13), Points(14))
                    End If
                    If V_DAY_NGOAI > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(11), Points(12))
                    End If
                    gocB_THANH_VCol.Dispose()
                End If
            Else
                ' Traced from the bottom-left corner: the wall strip lies between x = TAI_DAY and
                ' TAI_DAY + B_THANH_V. The bottom band spans the full width, but the top band
                ' extends only to the right of the wall.
                Dim x0 As Decimal = 0 + 0
                Dim y0 As Decimal = H_NAP_V + CDD_V + H_DAY_V
                ' The right edge is TAI_DAY + B_THANH_V + vd_L, while the scale was sized for 2 *
                ' vd_L + B_THANH_V. With TAI_DAY 300 and B_THANH_V 200, the outline spans 1200 of
                ' 1600 units, three quarters of the box width.
                Dim x1 As Decimal = TAI_DAY + B_THANH_V + vd_L
                Dim y1 As Decimal = y0
                Dim x2_1 As Decimal = x1
                Dim y2_1 As Decimal = H_NAP_V + CDD_V
                Dim x3 As Decimal = TAI_DAY + B_THANH_V + V_DAY_TRONG
                Dim y3 As Decimal = y2_1
                Dim x4 As Decimal = TAI_DAY + B_THANH_V
                Dim y4 As Decimal = CDD_V - V_DAY_TRONG + H_NAP_V
                Dim x5 As Decimal = x4
                Dim y5 As Decimal = V_NAP_TRONG + H_NAP_V
                Dim x6 As Decimal = TAI_DAY + B_THANH_V + V_NAP_TRONG
                Dim y6 As Decimal = H_NAP_V
                Dim x7 As Decimal = x1
                Dim y7 As Decimal = y6
                Dim x8 As Decimal = x7

                Dim y8 As Decimal = 0 + 0

                ' From the top-right corner the outline returns along y = 0 to the outer wall face
                ' at x = TAI_DAY and runs down it. Points 10-11 form the outer chamfer into the
                ' bottom band, which reaches left to x = 0.
                Dim x9 As Decimal = TAI_DAY
                Dim y9 As Decimal = y8
                Dim x10 As Decimal = TAI_DAY
                Dim y10 As Decimal = CDD_V - V_DAY_NGOAI + H_NAP_V
                Dim x11 As Decimal = TAI_DAY - V_DAY_NGOAI
                Dim y11 As Decimal = CDD_V + H_NAP_V

                Dim x12 As Decimal = 0 + 0
                Dim y12 As Decimal = y11

                ' Thirteen corners. The closing segment 12-0 uses the thick pen, so only 1-2 and
                ' 7-8 on the right edge are drawn silver.
                Dim Points(12) As Point
                Points(0) = New Point((lx + x0) * TY_LE_X, (ly + y0) * TY_LE_Y)
                Points(1) = New Point((lx + x1) * TY_LE_X, (ly + y1) * TY_LE_Y)
                Points(2) = New Point((lx + x2_1) * TY_LE_X, (ly + y2_1) * TY_LE_Y)
                Points(3) = New Point((lx + x3) * TY_LE_X, (ly + y3) * TY_LE_Y)
                Points(4) = New Point((lx + x4) * TY_LE_X, (ly + y4) * TY_LE_Y)
                Points(5) = New Point((lx + x5) * TY_LE_X, (ly + y5) * TY_LE_Y)
                Points(6) = New Point((lx + x6) * TY_LE_X, (ly + y6) * TY_LE_Y)
                Points(7) = New Point((lx + x7) * TY_LE_X, (ly + y7) * TY_LE_Y)
                Points(8) = New Point((lx + x8) * TY_LE_X, (ly + y8) * TY_LE_Y)
                Points(9) = New Point((lx + x9) * TY_LE_X, (ly + y9) * TY_LE_Y)
                Points(10) = New Point((lx + x10) * TY_LE_X, (ly + y10) * TY_LE_Y)
                Points(11) = New Point((lx + x11) * TY_LE_X, (ly + y11) * TY_LE_Y)
                Points(12) = New Point((lx + x12) * TY_LE_X, (ly + y12) * TY_LE_Y)

                Dim lineColor As Color = Color.Orange
                Dim lineColor1 As Color = Color.Silver
                Using pen5 As New Pen(lineColor, 5), pen2 As New Pen(lineColor1, 2)
                    g.DrawLine(pen5, Points(0), Points(1))
                    g.DrawLine(pen2, Points(1), Points(2))
                    g.DrawLine(pen5, Points(2), Points(3))
                    g.DrawLine(pen5, Points(3), Points(4))
                    g.DrawLine(pen5, Points(4), Points(5))
                    g.DrawLine(pen5, Points(5), Points(6))
                    g.DrawLine(pen5, Points(6), Points(7))
                    g.DrawLine(pen2, Points(7), Points(8))
                    g.DrawLine(pen5, Points(8), Points(9))
                    g.DrawLine(pen5, Points(9), Points(10))
                    g.DrawLine(pen5, Points(10), Points(11))
                    g.DrawLine(pen5, Points(11), Points(12))
                    g.DrawLine(pen5, Points(12), Points(0))
                End Using


                If chb_THEP_VAT_GOC.Checked Then
                    Dim gocB_THANH_VCol As New Pen(Color.FromArgb(80, 220, 160), 3)
                    If V_DAY_TRONG > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(3), Points(4))
                    End If
                    If V_NAP_TRONG > 0 Then
                        g.DrawLine(gocB_THANH_VCol, Points(5), Points(6))
                    End If
                    If V_DAY_NGOAI > 0 Then
                        ' The outer chamfer is highlighted only when it fits inside the bottom
                        ' projection. TAI_DAY 300 with V_DAY_NGOAI 100 draws it; TAI_DAY 100 with
                        ' V_DAY_NGOAI 100 does not.
                        If TAI_DAY > V_DAY_NGOAI Then
                            g.DrawLine(gocB_THANH_VCol, Points(10), Points(11))
                        End If
                    End If
                    gocB_THANH_VCol.Dispose()
                End If
            End If

            ' The new bitmap is assigned before the old image is disposed, so the PictureBox never
            ' holds a disposed image. bm stays alive as the control's image, and g keeps drawing
            ' onto it.
            Dim oldImage As System.Drawing.Image = pic1.Image
            pic1.Image = bm
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws white dashes of length d through g onto the bitmap last built by newbitmap11; the
    ''' result shows once the PictureBox repaints. d must be positive for the loop to advance.
    ''' </summary>
    Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim i As Integer
        For y = p1.Y To p2.Y Step d
            ' Dash k starts at p1.Y + k * (d + 10), because the 10 * i term adds a 10-unit gap per
            ' step. With p1.Y 0, p2.Y 100 and d 10, the eleven dashes start at 0, 20, … 200.
            Me.g.DrawLine(Pens.White, p1.X, y + 10 * i, p2.X, y + d + 10 * i)
            ' A 2-px dot 4 to 6 units past each dash end sits in the gap. It is drawn only while y
            ' < p2.Y - 7 * d; in the example above that means y < 30, so only the first three
            ' dashes get a dot.
            If y < p2.Y - d * 7 Then Me.g.DrawLine(Pens.White, p1.X, CInt(y + d + 10 * i) + 4, p2.X, CInt(y + d + 10 * i) + 6)
            i += 1
        Next y
    End Sub
    ''' <summary>
    ''' A left-button drag paints a short crosshair straight onto the control. Any other movement
    ''' records the position for the full-length crosshair drawn in Picture_2_Paint.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles Picture_2.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = Picture_2.CreateGraphics()
            ' CreateGraphics draws on the screen surface, not on the bitmap. Clearing to white
            ' hides the preview until the control repaints, and nothing drawn here survives that
            ' repaint.
            g.Clear(Color.White)

            ' Vẽ đường ngang
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)

            ' Vẽ đường dọc
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ''' <summary>
    ''' Outside the client area, the stored position and the last crosshair stay unchanged; only the
    ''' cursor is reset.
    ''' </summary>
    Private Sub UpdateCrosshairPosition(location As Point)
        If Picture_2.ClientRectangle.Contains(location) Then
            Picture_2.Cursor = Cursors.Cross

            ' Vẽ lại toàn bộ nội dung
            Picture_2.Invalidate()

            ' Invalidate only queues a repaint, so Paint runs later and already sees this new
            ' position.
            lastMousePosition = location
        Else
            Picture_2.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles Picture_2.Paint
        ' Point.Empty, (0, 0), doubles as "no position yet", so a pointer at the top-left pixel
        ' draws no crosshair. The ±2000 px white lines go over the image the PictureBox has
        ' already painted.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' Each run of the AutoCAD command VVB_SXCAD builds a fresh form and shows it modally; Using
    ''' disposes the form once the dialog closes.
    ''' </summary>
    <CommandMethod("VVB_SXCAD")>
    Public Sub SHOW_VE_VACH_BE()
        Using frm As New main_Vach_Be()
            frm.ShowDialog()
        End Using
    End Sub
End Class
