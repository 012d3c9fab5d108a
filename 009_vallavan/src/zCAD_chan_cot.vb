' Previews and draws a steel column base. The form reads plate, section, bolt and stiffener sizes
' from text boxes, and newbitmap1 redraws a scaled picture of them into PictureBox1 whenever an
' input changes. The preview draws through the shared Graphics field g, so Drawdashdotline only
' works after newbitmap1 has pointed g at the new bitmap. Mouse handlers lay a crosshair over the
' finished image through the Paint event. The VECHANCOT_ZCAD AutoCAD command opens the form
' modally, and VE_CHANCOT_ZCAD hides the form, asks for an insertion point, and adds the plate
' rectangle and the twelve-point section outline to the drawing.
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry


Public Class zCAD_chan_cot
    Dim bmp As Bitmap      ' Tạo một Bitmap
    Dim drawColor As Color     ' Tạo một Color
    ''' <summary>
    ''' Set by newbitmap1 to the Graphics of the current bitmap; Drawdashdotline draws through it,
    ''' so it must only run after newbitmap1 has assigned it.
    ''' </summary>
    Dim g As Graphics      ' Tạo một Graphics

    ''' <summary>
    ''' Draws the first preview, then sets the bolt count to 4, the value at which the extra
    ''' bolt-row controls stay hidden.
    ''' </summary>
    Private Sub chan_cot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        newbitmap1(PictureBox1)
        sl_bl1.Text = 4
    End Sub

    Private Sub frm_MongBang_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.S Then
        End If

        If e.Control And e.KeyCode = Keys.O Then
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole preview in a fresh bitmap and gives it to pic only at the end, so if a
    ''' step throws, the old image stays. Each text box is converted to Decimal implicitly, so an
    ''' empty or non-numeric entry, or a zero plate width or height, raises an exception that the
    ''' empty Catch swallows.
    ''' </summary>
    Public Sub newbitmap1(pic As PictureBox)
        Try
            ' Centres the stiffeners on the section height before they are read back below: Hcot1
            ' = 400 and day_tang_cung1 = 10 give 195, so the stiffener spans 195 to 205 from the
            ' section top.
            Y_tang_cung1.Text = Hcot1.Text / 2 - day_tang_cung1.Text / 2

            ' Khi khởi tạo một bitmap mới với kích thước bằng với kích thước của PictureBox
            Dim Bitmap1 As Bitmap = New Bitmap(pic.Width, pic.Height)
            g = Graphics.FromImage(Bitmap1)
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' Vertical centre line down the middle of the picture, 5 px in from top and bottom,
            ' with dashes 15.4 px long.
            Me.Drawdashdotline(New Point(CInt(pic.Width / 2), 5), New Point(CInt(pic.Width / 2), pic.Height - 5), 15.4)


            ' Khởi tạo tọa độ gốc x0, y0, 
            Dim x0 As Integer = 0, y0 As Integer = 0

            Dim Ma_x1_ As Decimal = Ma_x1.Text   '=Ma_x*2 + Bcot
            Dim Ma_y1_ As Decimal = Ma_y1.Text
            Dim bcot_ As Decimal = Bcot1.Text
            Dim Hcot_ As Decimal = Hcot1.Text

            ' Plate size in model units is the section size plus a margin on each side: Bcot1 =
            ' 300 and Ma_x1 = 50 give Ma_x = 400.
            Dim Ma_x As Decimal = bcot_ + (2 * Ma_x1_)
            Dim Ma_y As Decimal = Hcot_ + (2 * Ma_y1_)

            Dim w As Decimal = pic.Width - x0
            ' Pixels per model unit, worked out separately for each axis so that the plate fills
            ' the picture; a 400 px wide picture with Ma_x = 400 gives x = 1. When the picture and
            ' the plate have different proportions, the two scales differ and shapes stretch.
            Dim x As Decimal = (w / (Ma_x + x0)) * 1

            Dim h As Decimal = pic.Height - y0
            Dim y As Decimal = (h / (Ma_y + y0)) * 1

            ' Plate outline corners, clockwise from the top-left; screen y grows downward.
            Dim ptCot(3) As Point
            ptCot(0) = New Point(x0 * x, y0 * y)
            ptCot(1) = New Point((x0 + Ma_x) * x, y0 * y)
            ptCot(2) = New Point((x0 + Ma_x) * x, (y0 + Ma_y) * y)
            ptCot(3) = New Point(x0 * x, (y0 + Ma_y) * y)
            Dim Color2 As Color = Color.Orange


            g.DrawLine(New Pen(Color2, 7), ptCot(0), ptCot(1))
            g.DrawLine(New Pen(Color2, 7), ptCot(1), ptCot(2))
            g.DrawLine(New Pen(Color2, 7), ptCot(2), ptCot(3))
            g.DrawLine(New Pen(Color2, 7), ptCot(3), ptCot(0))

            ' Xac dinh tọa độ mảnh ghép
            Dim Day_canh As Decimal = Day_canh1.Text
            ' Web thickness comes from Day_bung1, while the flange thickness and Day_bung are both
            ' read from Day_canh1.
            Dim Day_kep As Decimal = Day_bung1.Text
            Dim Day_bung As Decimal = Day_canh1.Text
            ' Clear height of the web between the flanges: overall height minus two flange
            ' thicknesses.
            Dim Hcot As Decimal = Hcot_ - (2 * Day_bung)

            ' Twelve corners of the I-shaped section. They start at the top-left of the top
            ' flange, run along the top, go down the right face of the web and around the bottom
            ' flange, then come back up the left side. The web is centred at Ma_x1_ + bcot_/2.
            Dim pt_canh_kep(11) As Point
            pt_canh_kep(0) = New Point((x0 + Ma_x1_) * x, (y0 + Ma_y1_) * y)
            pt_canh_kep(1) = New Point((x0 + Ma_x1_ + bcot_) * x, (y0 + Ma_y1_) * y)
            pt_canh_kep(2) = New Point((x0 + Ma_x1_ + bcot_) * x, (y0 + Ma_y1_ + Day_canh) * y)
            pt_canh_kep(3) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2) * x, (y0 + Ma_y1_ + Day_canh) * y)
            pt_canh_kep(4) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2) * x, (y0 + Ma_y1_ + Day_canh + Hcot) * y)
            pt_canh_kep(5) = New Point((x0 + Ma_x1_ + bcot_) * x, (y0 + Ma_y1_ + Day_canh + Hcot) * y)
            pt_canh_kep(6) = New Point((x0 + Ma_x1_ + bcot_) * x, (y0 + Ma_y1_ + Day_canh + Hcot + Day_canh) * y)
            pt_canh_kep(7) = New Point((x0 + Ma_x1_) * x, (y0 + Ma_y1_ + Day_canh + Hcot + Day_canh) * y)
            pt_canh_kep(8) = New Point((x0 + Ma_x1_) * x, (y0 + Ma_y1_ + Day_canh + Hcot) * y)
            pt_canh_kep(9) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2) * x, (y0 + Ma_y1_ + Day_canh + Hcot) * y)
            pt_canh_kep(10) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2) * x, (y0 + Ma_y1_ + Day_canh) * y)
            pt_canh_kep(11) = New Point((x0 + Ma_x1_) * x, (y0 + Ma_y1_ + Day_canh) * y)


            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(0), pt_canh_kep(1))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(1), pt_canh_kep(2))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(2), pt_canh_kep(3))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(3), pt_canh_kep(4))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(4), pt_canh_kep(5))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(5), pt_canh_kep(6))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(6), pt_canh_kep(7))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(7), pt_canh_kep(8))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(8), pt_canh_kep(9))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(9), pt_canh_kep(10))
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(10), pt_canh_kep(11))
            ' Closes the outline from the last corner back to the first.
            g.DrawLine(New Pen(Color2, 3), pt_canh_kep(0), pt_canh_kep(11))

            ' ve bulong
            Dim r_buong As Decimal = 1
            Dim X_buong As Decimal = X_buong1.Text
            Dim Y_buong As Decimal = Y_buong1.Text
            Dim Color3 As Color = Color.LightGray
            ' Four corner bolts, each set in from the nearest plate edges by X_buong and Y_buong.
            ' Each circle's box is one model unit scaled by x on both sides so it stays round, and
            ' the 20 px pen makes it look solid.
            Dim rec_buong1 As Rectangle = New Rectangle((x0 + X_buong - r_buong / 2) * x, (y0 + Y_buong - r_buong / 2) * y, r_buong * x, r_buong * x)
            g.DrawEllipse(New Pen(Color3, 20), rec_buong1)
            Dim rec_buong2 As Rectangle = New Rectangle((Ma_x - X_buong - r_buong / 2) * x, (y0 + Y_buong - r_buong / 2) * y, r_buong * x, r_buong * x)
            g.DrawEllipse(New Pen(Color3, 20), rec_buong2)
            Dim rec_buong3 As Rectangle = New Rectangle((Ma_x - X_buong - r_buong / 2) * x, (Ma_y - Y_buong - r_buong / 2) * y, r_buong * x, r_buong * x)
            g.DrawEllipse(New Pen(Color3, 20), rec_buong3)
            Dim rec_buong4 As Rectangle = New Rectangle((x0 + X_buong - r_buong / 2) * x, (Ma_y - Y_buong - r_buong / 2) * y, r_buong * x, r_buong * x)
            g.DrawEllipse(New Pen(Color3, 20), rec_buong4)

            ' ve tang cung
            Dim Day_tang_cung As Decimal = day_tang_cung1.Text
            Dim Rong_tang_cung As Decimal = rong_tang_cung1.Text
            Dim Y_tang_cung_ As Decimal = Y_tang_cung1.Text

            Dim pt_tang_cung(3) As Point
            ' Left stiffener: a rectangle Rong_tang_cung wide that runs outward from the left face
            ' of the web, Day_tang_cung thick, with its top Y_tang_cung_ below the section top.
            pt_tang_cung(0) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2) * x, (Y_tang_cung_ + Ma_y1_) * y)
            pt_tang_cung(1) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2 - Rong_tang_cung) * x, (Y_tang_cung_ + Ma_y1_) * y)
            pt_tang_cung(2) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2 - Rong_tang_cung) * x, (Y_tang_cung_ + Day_tang_cung + Ma_y1_) * y)
            pt_tang_cung(3) = New Point((x0 + Ma_x1_ + bcot_ / 2 - Day_kep / 2) * x, (Y_tang_cung_ + Day_tang_cung + Ma_y1_) * y)

            Dim color4 As Color = Color.White
            g.DrawLine(New Pen(color4, 2), pt_tang_cung(0), pt_tang_cung(1))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung(1), pt_tang_cung(2))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung(2), pt_tang_cung(3))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung(3), pt_tang_cung(0))

            Dim pt_tang_cung2(3) As Point
            ' Right stiffener, the mirror image, starting at the right face of the web.
            pt_tang_cung2(0) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2) * x, (Y_tang_cung_ + Ma_y1_) * y)
            pt_tang_cung2(1) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2 + Rong_tang_cung) * x, (Y_tang_cung_ + Ma_y1_) * y)
            pt_tang_cung2(2) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2 + Rong_tang_cung) * x, (Y_tang_cung_ + Day_tang_cung + Ma_y1_) * y)
            pt_tang_cung2(3) = New Point((x0 + Ma_x1_ + bcot_ / 2 + Day_kep / 2) * x, (Y_tang_cung_ + Day_tang_cung + Ma_y1_) * y)
            g.DrawLine(New Pen(color4, 2), pt_tang_cung2(0), pt_tang_cung2(1))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung2(1), pt_tang_cung2(2))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung2(2), pt_tang_cung2(3))
            g.DrawLine(New Pen(color4, 2), pt_tang_cung2(3), pt_tang_cung2(0))

            ' Label offset in model units, multiplied by the axis scales below.
            Dim t As Decimal = 3
            ' ve duong kich thuoc thanh phan 1
            Dim ketdim As Pen = New Pen(System.Drawing.Color.Silver)
            ' Most dimensions are drawn twice in opposite directions with this arrow end cap,
            ' which puts an arrowhead at both ends.
            ketdim.EndCap = LineCap.ArrowAnchor
            g.DrawLine(ketdim, (0 * x), (Y_buong * y), (X_buong * x), (Y_buong * y))
            g.DrawLine(ketdim, (X_buong * x), (Y_buong * y), (0 * x), (Y_buong * y))
            ' Labels print the Decimal values themselves, placed near the middle of their
            ' dimension line.
            g.DrawString(X_buong, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (X_buong / 2 - 2 * t) * x, (Y_buong - 3 * t - 15) * y)

            g.DrawLine(ketdim, (X_buong * x), (Y_buong * y), (X_buong * x), 0 * y)
            g.DrawLine(ketdim, (X_buong * x), 0 * y, (X_buong * x), (Y_buong * y))
            g.DrawString(Y_buong, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (X_buong - 4 * t) * x, (Y_buong / 2 - 2 * t) * y)

            ' Drawn in one direction only, so this dimension has a single arrowhead, at the top of
            ' the section.
            g.DrawLine(ketdim, (Ma_x / 2 + 2 * Ma_x1_) * x, (Y_tang_cung_ + Ma_y1_) * y, (Ma_x / 2 + 2 * Ma_x1_) * x, (Ma_y1_) * y)
            g.DrawString(Y_tang_cung_, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (Ma_x / 2 + 2 * Ma_x1_ - 4 * t) * x, (Ma_y1_ + Y_tang_cung_ / 2 - 2 * t) * y)

            g.DrawLine(ketdim, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Ma_y1_) * y, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (0) * y)
            g.DrawLine(ketdim, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (0) * y, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Ma_y1_) * y)
            g.DrawString(Ma_y1_, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (Ma_x - Ma_x1_ + Ma_x1_ / 2 - 3 * t) * x, (Ma_y1_ / 2 - t) * y)

            g.DrawLine(ketdim, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Ma_y1_) * y, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Hcot_ + Ma_y1_) * y)
            g.DrawLine(ketdim, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Hcot_ + Ma_y1_) * y, (Ma_x - Ma_x1_ + Ma_x1_ / 2) * x, (Ma_y1_) * y)
            g.DrawString(Hcot_, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (Ma_x - Ma_x1_ + Ma_x1_ / 2 - 3 * t - 5) * x, ((Hcot_ + 2 * Ma_y1_) / 2 - 2 * t) * y)

            ' Horizontal dimensions sit at a fixed Ma_y1_ + Day_canh + Hcot_ - 50 model units,
            ' near the bottom of the section; the 50 and 70 offsets do not scale with the section.
            g.DrawLine(ketdim, (0 * x), (Ma_y1_ + Day_canh + Hcot_ - 50) * y, (Ma_x1_ * x), (Ma_y1_ + Day_canh + Hcot_ - 50) * y)
            g.DrawLine(ketdim, (Ma_x1_ * x), (Ma_y1_ + Day_canh + Hcot_ - 50) * y, (0 * x), (Ma_y1_ + Day_canh + Hcot_ - 50) * y)
            g.DrawString(Ma_x1_, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, (t * x), (Hcot_ + Ma_y1_ - t - 70) * y)

            g.DrawLine(ketdim, (Ma_x1_ * x), (Ma_y1_ + Day_canh + Hcot_ - 50) * y, (Ma_x1_ + bcot_) * x, (Ma_y1_ + Day_canh + Hcot_ - 50) * y)
            g.DrawLine(ketdim, (Ma_x1_ + bcot_) * x, (Ma_y1_ + Day_canh + Hcot_ - 50) * y, (Ma_x1_) * x, (Ma_y1_ + Day_canh + Hcot_ - 50) * y)
            g.DrawString(bcot_, New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular), Brushes.White, ((bcot_ + Ma_x1_) / 2) * x, (Hcot_ + Ma_y1_ - t - 70) * y)

            ' The extra bolt-row controls are hidden at the start of each redraw and shown again
            ' only when more than four bolts are chosen.
            bn_next.Visible = False
            Label19.Visible = False
            Label20.Visible = False
            Label21.Visible = False
            doi_xung_tang_cung.Visible = False
            khoang_cach_bulong.Visible = False
            Y_buong2.Visible = False

            Dim sl_Bl As Decimal = sl_bl1.Text
            If sl_Bl > 4 Then
                bn_next.Visible = True
                Label19.Visible = True
                Label20.Visible = True
                Label21.Visible = True
                doi_xung_tang_cung.Visible = True
                khoang_cach_bulong.Visible = True
                Y_buong2.Visible = True
                ' Extra rows per half of the plate: 8 bolts give num = 1 and 12 give num = 2. The
                ' loop below draws num + 1 rows per half, with a bolt at each side, which adds
                ' back up to the chosen count.
                Dim num As Decimal = sl_Bl / 4 - 1
                Dim Ymb As Decimal = Y_buong
                Dim doi_xung As Decimal = doi_xung_tang_cung.Text
                Y_buong2.Text = Y_buong1.Text

                Dim ty1 As Decimal = pic.Height / 2
                Dim tz1 As Decimal = Ma_y / 2
                ' ty and ty_2 both reduce to pic.Height / Ma_y, the same scale as y.
                Dim ty As Decimal = ty1 / tz1

                Dim ty2 As Decimal = pic.Height / 2
                Dim tz2 As Decimal = Ma_y / 2
                Dim ty_2 As Decimal = ty2 / tz2


                ' Row pitch: the space between the corner bolt row and the central gap doi_xung,
                ' split into num steps. With Ma_y = 500, Ymb = 50, doi_xung = 100 and num = 1, Stt
                ' = (500 - 200) / 2 / 1 = 150. The top rows then fall at 50 and 200, and the
                ' bottom rows at 300 and 450, which is Ma_y - Ymb.
                Dim Stt As Decimal = ((Ma_y - (Ymb * 2 + doi_xung)) / 2) / num
                ' The computed pitch is written back to the form for the user to see.
                khoang_cach_bulong.Text = Stt
                Dim taidiem As Decimal = Ma_y / 2 - doi_xung / 2 - Ymb

                Dim j As Decimal = num
                Dim i As Decimal = 0
                ' i runs from 0 to num inclusive; row 0 of the top half redraws the corner bolts
                ' drawn earlier.
                While i <= j
                    Dim y1 As Decimal = ((Ymb + Stt * i) - r_buong / 2) * ty
                    Dim rec_buong111 As Rectangle = New Rectangle((x0 + X_buong - r_buong / 2) * x, y1, (r_buong * x), (r_buong * x))
                    g.DrawEllipse(New Pen(Color3, 20), rec_buong111)
                    Dim rec_buong112 As Rectangle = New Rectangle((Ma_x - X_buong - r_buong / 2) * x, y1, (r_buong * x), (r_buong * x))
                    g.DrawEllipse(New Pen(Color3, 20), rec_buong112)
                    ' Bottom-half rows start just below the central gap, at Ma_y/2 + doi_xung/2,
                    ' and step down by Stt.
                    Dim t11 As Decimal = ((Ma_y / 2 + doi_xung / 2 + Stt * i) + r_buong / 2) * ty_2
                    Dim rec_buong113 As Rectangle = New Rectangle((Ma_x - X_buong - r_buong / 2) * x, t11, (r_buong * x), (r_buong * x))
                    g.DrawEllipse(New Pen(Color3, 20), rec_buong113)
                    Dim rec_buong114 As Rectangle = New Rectangle((x0 + X_buong - r_buong / 2) * x, t11, (r_buong * x), (r_buong * x))
                    g.DrawEllipse(New Pen(Color3, 20), rec_buong114)
                    i = i + 1
                End While
            End If
            ' Assigned last, so the picture only changes once every shape has been drawn.
            pic.Image = Bitmap1
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Draws a dashed line with a small dot in each gap. On pass i the dash runs from y + 10i to y
    ''' + d + 10i, so each dash starts d + 10 px after the one before. With p1.Y = 5 and d = 15.4,
    ''' the first dash covers 5 to 20.4, the dot 24 to 26, and the next dash starts at 30.4. Dots
    ''' stop once y is within seven steps of p2.Y. Only the X values of p1 and p2 set the segment
    ''' ends, so a vertical line is expected.
    ''' </summary>
    Sub Drawdashdotline(p1 As Point, p2 As Point, d As Double)
        Dim i As Integer
        For y As Double = p1.Y To p2.Y Step d
            g.DrawLine(Pens.White, p1.X, CInt(y + 10 * i), p2.X, CInt(y + d + 10 * i))
            If y < p2.Y - d * 7 Then
                g.DrawLine(Pens.White, p1.X, CInt(y + d + 10 * i) + 4, p2.X, CInt(y + d + 10 * i) + 6)
            End If
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Redraws on focus as well as on each edit below; every handler rebuilds the whole preview.
    ''' </summary>
    Private Sub Hcot1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hcot1.GotFocus
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Hcot1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Hcot1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Bcot1_TextChanged(sender As Object, e As EventArgs) Handles Bcot1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Day_bung1_TextChanged(sender As Object, e As EventArgs) Handles Day_bung1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Ma_x1_TextChanged(sender As Object, e As EventArgs) Handles Ma_x1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Ma_y1_TextChanged(sender As Object, e As EventArgs) Handles Ma_y1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Day_ma1_TextChanged(sender As Object, e As EventArgs) Handles Day_ma1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    ''' <summary>
    ''' The bolt count is a list selection, so this redraws when the selected item changes, which
    ''' also shows or hides the extra bolt-row controls.
    ''' </summary>
    Private Sub sl_bl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles sl_bl1.SelectedIndexChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub DK_buong1_TextChanged(sender As Object, e As EventArgs) Handles DK_buong1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub L_buong1_TextChanged(sender As Object, e As EventArgs) Handles L_buong1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub X_buong1_TextChanged(sender As Object, e As EventArgs) Handles X_buong1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Y_buong1_TextChanged(sender As Object, e As EventArgs) Handles Y_buong1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub rong_tang_cung1_TextChanged(sender As Object, e As EventArgs) Handles rong_tang_cung1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub cao_tang_cung1_TextChanged(sender As Object, e As EventArgs) Handles cao_tang_cung1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    Private Sub day_tang_cung1_TextChanged(sender As Object, e As EventArgs) Handles day_tang_cung1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    ''' <summary>
    ''' Redraws with the current extra-row inputs.
    ''' </summary>
    Private Sub bn_next_Click(sender As Object, e As EventArgs) Handles bn_next.Click
        newbitmap1(PictureBox1)
    End Sub

    Private Sub Day_canh1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Day_canh1.TextChanged
        newbitmap1(PictureBox1)
    End Sub

    ''' <summary>
    ''' Holding the left button draws a temporary crosshair straight onto the control; otherwise the
    ''' position is stored and the Paint handler draws it.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Draws on the control surface, not on the bitmap: it clears the picture to white and draws a
    ''' 40 px cross, and the next repaint brings back the preview image.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = PictureBox1.CreateGraphics
            g.Clear(Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ''' <summary>
    ''' Invalidate only queues a repaint, so the position stored on the next line is already set
    ''' when PictureBox1_Paint runs.
    ''' </summary>
    Private Sub UpdateCrosshairPosition(location As Point)
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            ' bien này de xóa dường cũ.
            PictureBox1.Invalidate()
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private lastMousePosition As Point
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.Black, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.Black, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

    ''' <summary>
    ''' AutoCAD command that shows a new instance of this form modally; only after the form closes
    ''' does it set up the drawing environment and the dimension style.
    ''' </summary>
    <CommandMethod("VECHANCOT_ZCAD")>
    Sub zCAD_VECHANCOT()
        Dim frmMongBan = New zCAD_chan_cot
        With frmMongBan
            .ShowDialog()
        End With

        Call Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Call mdl_setup_sxcad.Create_Dim_Style_Sub()
    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing statement. A text box that fails to convert leaves
    ''' its variable at zero, and drawing carries on with that value.
    ''' </summary>
    Public Sub VE_CHANCOT_ZCAD()

        On Error Resume Next

        ' The form is hidden while the user picks the insertion point, and shown again with no
        ' drawing if SYS_GET_OUT2 comes back True.
        Me.Hide()
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt..."})
        If SYS_GET_OUT2 = True Then
            MyBase.Show()
            Exit Sub
        End If

        Dim Y_buong_ As Decimal = Y_buong1.Text
        Dim Hcot_ As Decimal = Hcot1.Text
        Dim Ma_y1_ As Decimal = Ma_y1.Text
        Dim Day_canh_ As Decimal = Day_canh1.Text
        Dim Y_tang_cung_ As Decimal = Y_tang_cung1.Text
        Dim Day_tang_cung_ As Decimal = day_tang_cung1.Text
        Dim Ma_x1_ As Decimal = Ma_x1.Text
        Dim Day_kep_ As Decimal = Day_bung1.Text
        Dim Bcot_ As Decimal = Bcot1.Text
        Dim X_buong_ As Decimal = X_buong1.Text
        Dim rong_tang_cung_ As Decimal = rong_tang_cung1.Text

        Dim X_buong, pt4_y, pt4_x, ptb_y, pt2_x, pt1_y, ptm_x, ptb_x As Decimal

        X_buong = Y_buong_ : Dim Mem_00 As Decimal = X_buong
        ' Plate height, the same as Ma_y in the preview: section height plus the margin on both
        ' sides.
        Dim Bmb As Decimal = Hcot_ + (2 * Ma_y1_)
        'Tinh toan cac do dai cua ma
        Dim pt0_x As Decimal = Bmb - Mem_00 - X_buong

        pt4_y = Ma_y1_ : Dim mem_canh_bung As Decimal = pt4_y
        pt4_x = Day_canh_ : Dim mem_canh As Decimal = pt4_x
        ptb_y = Y_tang_cung_ : Dim mem_tam_tang_cung_y As Decimal = ptb_y
        Dim pt_c4_y As Decimal = Day_tang_cung_
        pt2_x = Ma_x1_ : Dim mem_ma_goc As Decimal = pt2_x
        Dim pt_c3_x As Decimal = Day_kep_
        ' Flange overhang on each side of the web. Bma then adds back up to 2*Ma_x1 + Bcot, the
        ' preview's Ma_x: Bcot = 300, Day_kep = 10 and Ma_x1 = 50 give an overhang of 145 and Bma
        ' = 100 + 290 + 10 = 400.
        pt1_y = ((Bcot_ - Day_kep_) / 2) : Dim mem1_y As Decimal = pt1_y
        Dim Bma As Decimal = (2 * mem_ma_goc) + (2 * mem1_y) + pt_c3_x
        ptm_x = X_buong_ : Dim mem_tam_ma_x As Decimal = ptm_x
        Dim pt_c0_x As Decimal = Bma - mem_tam_ma_x - ptm_x
        ptb_x = rong_tang_cung_ : Dim mem_tang_cung_x As Decimal = ptb_x

        ' Plate rectangle corners in drawing units, with the origin at the plate's bottom-left.
        Dim hv_x1 As Decimal = 0
        Dim hv_y1 As Decimal = 0
        Dim hv_x2 As Decimal = 0
        Dim hv_y2 As Decimal = Bmb
        Dim hv_x3 As Decimal = Bma
        Dim hv_y3 As Decimal = Bmb
        Dim hv_x4 As Decimal = Bma
        Dim hv_y4 As Decimal = 0

        ' Section outline in AutoCAD's y-up coordinates, so the preview's top flange sits at Bmb -
        ' Ma_y1 here. The twelve points follow the same order as pt_canh_kep, starting at the
        ' top-left of the top flange.
        Dim p1_x As Decimal = mem_ma_goc
        Dim p1_y As Decimal = Bmb - pt4_y
        Dim p2_x As Decimal = Bma - pt2_x
        Dim p2_y As Decimal = Bmb - pt4_y
        Dim p3_x As Decimal = p2_x
        Dim p3_y As Decimal = Bmb - pt4_x - pt4_y
        Dim p4_x As Decimal = mem_ma_goc + mem1_y + pt_c3_x
        Dim p4_y As Decimal = p3_y
        Dim p5_x As Decimal = mem_ma_goc + mem1_y + pt_c3_x
        Dim p5_y As Decimal = mem_canh_bung + mem_canh
        Dim p6_x As Decimal = Bma - pt2_x
        Dim p6_y As Decimal = p5_y
        Dim p7_x As Decimal = p6_x
        Dim p7_y As Decimal = mem_canh_bung
        Dim p8_x As Decimal = mem_ma_goc
        Dim p8_y As Decimal = p7_y
        Dim p9_x As Decimal = p8_x
        Dim p9_y As Decimal = p6_y
        Dim p10_x As Decimal = mem_ma_goc + mem1_y
        Dim p10_y As Decimal = p9_y
        Dim p11_x As Decimal = p10_x
        Dim p11_y As Decimal = p4_y
        Dim p12_x As Decimal = p8_x
        Dim p12_y As Decimal = p11_y

        ' Both shapes are given in plate-local coordinates and placed at the picked point, which
        ' CInt rounds to whole units.
        Call mdl_mongdon.hinh_vuong(hv_x1, hv_y1, hv_x3, hv_y3, "LA.BT", 0, CInt(pt.X), CInt(pt.Y))
        Call mdl_mongdon.AddPL12(p1_x, p1_y, p2_x, p2_y, p3_x, p3_y, p4_x, p4_y, p5_x, p5_y, p6_x, p6_y, p7_x, p7_y, p8_x, p8_y, p9_x, p9_y, p10_x, p10_y, p11_x, p11_y, p12_x, p12_y, "LA.BT", 2, True, CInt(pt.X), CInt(pt.Y))

    End Sub

    ''' <summary>
    ''' Draws into AutoCAD using the values currently in the form.
    ''' </summary>
    Private Sub btn_new_project_Click(sender As Object, e As EventArgs) Handles btn_new_project.Click
        Call VE_CHANCOT_ZCAD()
    End Sub

End Class
