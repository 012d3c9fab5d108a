' Keeps a live preview of bar rows in PictureBox1 in step with the form's inputs, and starts the
' drawing in AutoCAD. When any of the five count boxes changes, txtsllop1_TextChanged finds the
' largest count with Max5so and calls Main1. Main1 rebuilds the bitmap and outline with
' newbitmap1, picks the circle radius r, and calls Velop once per row. All drawing goes through
' the shared Graphics g, so newbitmap1 (or newbitmap) must run before Velop or Drawdashdotline.
' The checkbox handlers show or hide groups of inputs and write default values, and btnVe_Click
' runs the licence check, point pick and section drawing in a fixed order.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Internal.Forms
Imports Autodesk.AutoCAD.Windows.ToolPalette

Imports System.Data.SqlClient
Imports System.Drawing.Text
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning an Integer to Text stores "2" or "0". That raises txtSL_6.TextChanged, so the
    ''' preview is redrawn whenever all five count boxes hold numbers.
    ''' </summary>
    Sub cbThepBoSung_CheckedChanged_1(ByVal sender As Object, ByVal e As EventArgs) Handles COB_7_8.CheckedChanged
        If COB_7_8.Checked Then
            Label33.Show()
            txtSL_6.Show()
            Label32.Show()
            txtFi_6.Show()
            Label36.Show()
            Label35.Show()
            txtFi_7.Show()
            Label34.Show()
            txtA_7.Show()
            txtSL_6.Text = 2
        Else
            Label33.Hide()
            txtSL_6.Hide()
            Label32.Hide()
            txtFi_6.Hide()
            Label36.Hide()
            Label35.Hide()
            txtFi_7.Hide()
            Label34.Hide()
            txtA_7.Hide()
            txtSL_6.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' Applies the same show/hide and default-value logic as the CheckedChanged handlers, for every
    ''' checkbox at once, so the controls match the current check states without waiting for events.
    ''' </summary>
    Public Sub Checkbox_ok()
        If COB_7_8.Checked Then
            Label33.Show()
            txtSL_6.Show()
            Label32.Show()
            txtFi_6.Show()
            Label36.Show()
            Label35.Show()
            txtFi_7.Show()
            Label34.Show()
            txtA_7.Show()
            txtSL_6.Text = 2
        Else
            Label33.Hide()
            txtSL_6.Hide()
            Label32.Hide()
            txtFi_6.Hide()
            Label36.Hide()
            Label35.Hide()
            txtFi_7.Hide()
            Label34.Hide()
            txtA_7.Hide()
            txtSL_6.Text = 0
        End If
#Region " CheckBox "
        ' A count of 0 for a hidden row makes Velop draw nothing for it, because Velop only draws
        ' when n > 0.
        If COB_6.Checked Then
            txtSL_4_2.Show()
            Label24.Show()
            txtFi_4_2.Show()
            txtSL_4_2.Text = 2
        Else
            txtSL_4_2.Hide()
            Label24.Hide()
            txtFi_4_2.Hide()
            txtSL_4_2.Text = 0
        End If
        If COB_5.Checked Then
            txtSL_3_2.Show()
            Label23.Show()
            txtFi_3_2.Show()
            txtSL_3_2.Text = 2
        Else
            txtSL_3_2.Hide()
            Label23.Hide()
            txtFi_3_2.Hide()
            txtSL_3_2.Text = 0
        End If
#End Region

#Region "ThepBoSung"
        ' The defaults below are written every time this branch runs, so any values typed earlier
        ' into fa6, fa66, fa7 and fa77 are replaced.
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

            fa6.Text = 2
            fa66.Text = 14
            fa7.Text = 6
            fa77.Text = 400
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Replaces the shared bmp and g with a blank bitmap the size of pic, disposing the previous
    ''' Graphics and the previous image unless that image is the new bitmap. Only
    ''' Autodesk.AutoCAD.Runtime.Exception is caught, so an ArgumentException from a zero-sized
    ''' bitmap reaches the caller.
    ''' </summary>
    Public Sub newbitmap(ByVal pic As PictureBox)
        Try
            bmp = New Bitmap(pic.Width, pic.Height)
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bmp)
            Dim rec As New Rectangle(0, 0, pic.Width, pic.Height)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim oldImage As System.Drawing.Image = pic.Image
            pic.Image = bmp
            If oldImage IsNot Nothing AndAlso oldImage IsNot bmp Then oldImage.Dispose()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    'Rubber band picc
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicMB.MouseMove
        ' While the left button is held, a cross is drawn straight onto the control. Otherwise the
        ' position is stored and a repaint is requested, and Picture_2_Paint draws the long lines.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(ByVal location As Point)
        ' CreateGraphics draws on the screen surface, not into bmp. Clear therefore blanks the
        ' visible picture until the next repaint shows pic.Image again. Each arm of the cross is
        ' 20 px long.
        Using imageGraphics As Graphics = PicMB.CreateGraphics
            imageGraphics.Clear(Color.White)

            imageGraphics.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            imageGraphics.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)

        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        ' Only positions inside the client area update lastMousePosition. Outside it, the last
        ' stored position stays and Paint keeps drawing there.
        If PicMB.ClientRectangle.Contains(location) Then
            PicMB.Cursor = Cursors.Cross
            PicMB.Invalidate()
            lastMousePosition = location
        Else
            PicMB.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicMB.Paint
        ' Point.Empty (0,0) means that no position has been stored yet, so a pointer exactly at
        ' (0,0) draws nothing. Lines reaching 2000 px each way cover any ordinary box size.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' The bitmap is local, but g is the shared field. Later Velop calls in Main1 therefore draw
    ''' into this bitmap after it has become pic.Image.
    ''' </summary>
    Public Sub newbitmap1(ByVal pic As PictureBox)
        algleft = 5
        Try
            Dim bmp As New Bitmap(pic.Width, pic.Height)
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' Draws a vertical centre line at half the width, from 5 px below the top to 5 px
            ' above the bottom.
            Drawdashdotline(New Point(pic.Width / 2, 5), New Point(pic.Width / 2, pic.Height - 5), 15.4)

            'Chữ nhát
            Dim pts(7) As Point
            ' The eight points are the ends of the four straight edges of a rounded rectangle
            ' inset 5 px, with corner radii x across and y down. For a 200×300 box with x = y =
            ' 20, the top edge runs from (25,5) to (175,5).
            pts(0) = New Point(x + 5, 5)
            pts(1) = New Point(pic.Width - x - 5, 5)
            pts(2) = New Point(pic.Width - 5, y + 5)
            pts(3) = New Point(pic.Width - 5, pic.Height - y - 5)
            pts(4) = New Point(pic.Width - x - 5, pic.Height - 5)
            pts(5) = New Point(x + 5, pic.Height - 5)
            pts(6) = New Point(5, pic.Height - y - 5)
            pts(7) = New Point(5, y + 5)

            g.DrawLine(Pens.OrangeRed, pts(0), pts(1))
            g.DrawLine(Pens.OrangeRed, pts(2), pts(3))
            g.DrawLine(Pens.OrangeRed, pts(4), pts(5))
            g.DrawLine(Pens.OrangeRed, pts(6), pts(7))

            ' Each corner arc sweeps 90° inside a 2x by 2y box at that corner. Start angles are
            ' 180 for top-left, -90 for top-right, 0 for bottom-right and 90 for bottom-left.
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)

            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - (2 * x), 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - (2 * x), 5, 2 * x, 2 * y), -90, 90)

            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - (2 * x), pic.Height - 5 - (2 * y), 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - (2 * x), pic.Height - 5 - (2 * y), 2 * x, 2 * y), 0, 90)

            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - (2 * y), 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - (2 * y), 2 * x, 2 * y), 90, 90)

            Dim oldImage As Image = pic.Image
            pic.Image = bmp
            ' The new bitmap is always a fresh object, so the old image can be disposed without an
            ' identity check.
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Each pass draws a dash d long from i + 10k, so dashes are separated by 10 px gaps. For
    ''' example, with p1.Y = 5 and d = 15.4 the dashes are 5–20.4 and 30.4–45.8. A 2 px dot sits 4–6
    ''' px after each dash while i is more than 7d above p2.Y.
    ''' </summary>
    Public Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim k As Integer
        For i = p1.Y To p2.Y Step d
            g.DrawLine(Pens.White, p1.X, CInt(i + 10 * k), p2.X, CInt(i + d + 10 * k))
            If (i < p2.Y - d * 7) Then g.DrawLine(Pens.White, p1.X, CInt(i + d + 10 * k) + 4, p2.X, CInt(i + d + 10 * k) + 6)
            k += 1
        Next
    End Sub
    ''' <summary>
    ''' Draws n circles of radius r in one row of PictureBox1, with their tops at y; focused rows
    ''' use blue fill with a red outline. For n &gt; 1, the gap is z = (W − 20 − 2rn)/(n − 1), so
    ''' the first circle starts at x = 10 and the last ends at W − 10. For example, W = 300, r = 10
    ''' and n = 3 give z = 110 and left edges at 10, 130 and 270. If z is negative, the circles
    ''' overlap.
    ''' </summary>
    Public Sub Velop(ByVal n As Integer, ByVal y As Integer, ByVal focus As Boolean)
        If n > 0 Then
            Dim ddd As Integer
            ddd = ((PictureBox1.Width - 10)) / r
            If n > 1 Then
                Dim z As Double
                z = ((PictureBox1.Width) - 20 - 2 * r * n) / (n - 1)
                For i = 0 To n - 1
                    If focus = False Then
                        g.FillEllipse(Brushes.CadetBlue, New Rectangle(10 + i * (z + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Lime, New Rectangle(10 + i * (z + 2 * r), y, 2 * r, 2 * r))
                    Else
                        g.FillEllipse(Brushes.Blue, New Rectangle(10 + i * (z + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Red, New Rectangle(10 + i * (z + 2 * r), y, 2 * r, 2 * r))
                    End If
                Next
            Else
                ' A single circle is centred horizontally.
                If focus = False Then
                    g.FillEllipse(Brushes.CadetBlue, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Lime, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                Else
                    g.FillEllipse(Brushes.Blue, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Red, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' r is refitted only when CheckBox1 is checked and maxsl &gt; 0; otherwise it keeps the value
    ''' set from txtdktruc. For a 300×400 box, maxsl = 5 gives 280/10 = 28 &gt; 10, so r = 10, while
    ''' maxsl = 20 gives 280/40 − 1 = 6.
    ''' </summary>
    Public Sub Main1()
        newbitmap1(PictureBox1)
        If maxsl > 0 Then
            If CheckBox1.Checked = True Then
                If (Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) > 10 Then
                    r = 10
                Else
                    r = (Math.Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) - 1
                    If r < 1 Then r = 1
                End If
            End If
        End If
        'dãy 1 dưới
        Try
            ' Text is converted to the Integer n implicitly, so an empty or non-numeric box
            ' throws. Each row has its own Try, so a bad row is skipped and the other rows are
            ' still drawn.
            Velop(txtSL_3_1.Text, 10, txtSL_3_1.Focused)
        Catch
        End Try
        'dãy 1 trên
        Try
            ' The second top row sits 6 px below the circles of the first row.
            Velop(txtSL_3_2.Text, 10 + 2 * r + 6, txtSL_3_2.Focused)
        Catch
        End Try
        'dãy giữa
        Try
            ' The middle row's circles span Height/2 − r to Height/2 + r. With more than one bar,
            ' a line is also drawn along the tops of the circles and a short slanted tick at each
            ' end of the bottom. Counts of 0 or less draw nothing.
            Select Case CInt(txtSL_6.Text)
                Case 1
                    Velop(txtSL_6.Text, PictureBox1.Height / 2 - r, txtSL_6.Focused)
                Case Is > 1
                    g.DrawLine(Pens.OrangeRed, 10 + r, CInt(PictureBox1.Height / 2 - r), PictureBox1.Width - 10 - r, CInt(PictureBox1.Height / 2 - r))
                    g.DrawLine(Pens.OrangeRed, 10 + r - 1, CInt(PictureBox1.Height / 2 + r), 10 + r + 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    g.DrawLine(Pens.OrangeRed, PictureBox1.Width - 10 - r + 1, CInt(PictureBox1.Height / 2 + r), PictureBox1.Width - 10 - r - 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    Velop(txtSL_6.Text, PictureBox1.Height / 2 - r, txtSL_6.Focused)
            End Select
        Catch
        End Try
        'dãy 2 trên
        Try
            ' The bottom rows mirror the top ones: txtSL_4_1 sits 10 px above the bottom edge and
            ' txtSL_4_2 sits 6 px above it.
            Velop(txtSL_4_2.Text, PictureBox1.Height - 10 - 2 * r - 6 - 2 * r, txtSL_4_2.Focused)
        Catch
        End Try
        'dãy 2 dưới
        Try
            Velop(txtSL_4_1.Text, PictureBox1.Height - 10 - 2 * r, txtSL_4_1.Focused)
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Starts from 0, so the result is never negative. When all counts are 0 or less it returns 0,
    ''' and Main1 then skips the radius fit.
    ''' </summary>
    Public Function Max5so(a As Integer, b As Integer, c As Integer, d As Integer, e As Integer)
        Dim maxValue As Integer
        maxValue = 0
        If (a > maxValue) Then maxValue = a
        If (b > maxValue) Then maxValue = b
        If (c > maxValue) Then maxValue = c
        If (d > maxValue) Then maxValue = d
        If (e > maxValue) Then maxValue = e
        Return maxValue
    End Function
    ''' <summary>
    ''' Redraws only when all five boxes are non-empty and numeric. IsNumeric accepts values such as
    ''' "2.5", which CInt rounds to 2. Any exception is swallowed, leaving the previous preview on
    ''' screen.
    ''' </summary>
    Private Sub txtsllop1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSL_3_1.TextChanged, txtSL_3_2.TextChanged, txtSL_6.TextChanged, txtSL_4_2.TextChanged, txtSL_4_1.TextChanged
        Try
            If txtSL_3_1.Text <> "" AndAlso IsNumeric(txtSL_3_1.Text) = True Then
                If txtSL_3_2.Text <> "" AndAlso IsNumeric(txtSL_3_2.Text) = True Then
                    If txtSL_6.Text <> "" AndAlso IsNumeric(txtSL_6.Text) = True Then
                        If txtSL_4_2.Text <> "" AndAlso IsNumeric(txtSL_4_2.Text) = True Then
                            If txtSL_4_1.Text <> "" AndAlso IsNumeric(txtSL_4_1.Text) = True Then
                                maxsl = Max5so(CInt(txtSL_3_1.Text), CInt(txtSL_3_2.Text), CInt(txtSL_6.Text), CInt(txtSL_4_2.Text), CInt(txtSL_4_1.Text))
                                Main1()
                            End If
                        End If
                    End If
                End If
            End If
        Catch

        End Try
    End Sub

    Private Sub Form1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Main1 reads PictureBox1's current size each time, so it builds a bitmap that fits the new
    ''' size.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Main1()
    End Sub


    ''' <summary>
    ''' When CheckBox1 is unchecked, txtdktruc is taken as a diameter, so "16" gives r = 8.
    ''' Non-numeric text throws, is caught, and leaves r unchanged.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                r = txtdktruc.Text / 2
            Catch
            End Try
        End If
        Main1()
    End Sub

    Private Sub txtdktruc_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtdktruc.TextChanged
        Try
            ' Main1 sits inside the same Try, so text that cannot be converted also skips the
            ' redraw.
            r = txtdktruc.Text / 2
            Main1()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Redrawing on focus lets Velop read each box's Focused state, which highlights the row that
    ''' is being edited.
    ''' </summary>
    Private Sub txtdktruc_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtdktruc.GotFocus, txtSL_3_2.GotFocus, txtSL_4_2.GotFocus, txtSL_6.GotFocus, txtSL_3_1.GotFocus, txtSL_4_1.GotFocus
        Main1()
    End Sub

    Private Sub R_lanhto_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles R_mong_da.CheckedChanged
        ' Both radio buttons share hinh_anh_giang, so switching either one updates the picture.
        hinh_anh_giang()
    End Sub
    Private Sub R_o_vang_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles R_tuong_gach.CheckedChanged
        hinh_anh_giang()
    End Sub

    Private Sub txtSL1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSL1.SelectedIndexChanged
        Dim giatri1 As Decimal
        ' Val reads the leading number of the text. Counts of 4, 6, 8, 10 or 12 check cob_thep_BS,
        ' 2 or 3 uncheck it, and any other value leaves it as it is.
        giatri1 = Val(txtSL1.Text)
        If giatri1 = 4 Or giatri1 = 6 Or giatri1 = 8 Or giatri1 = 10 Or giatri1 = 12 Then
            cob_thep_BS.Checked = True
        ElseIf giatri1 = 2 Or giatri1 = 3 Then
            cob_thep_BS.Checked = False
        End If

    End Sub
    Private Sub Check_thep6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cob_thep_BS.CheckedChanged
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

            fa6.Text = 2
            fa66.Text = 14
            fa7.Text = 6
            fa77.Text = 400
        End If

    End Sub
    Public Sub hinh_anh_giang()
        ' If neither radio button is checked, both pictures keep their current visibility.
        If R_mong_da.Checked = True Then
            Pic_mong_da.Visible = True
            Pic_tuong_gach.Visible = False
        ElseIf R_tuong_gach.Checked = True Then
            Pic_mong_da.Visible = False
            Pic_tuong_gach.Visible = True
        End If
    End Sub
    Private Sub btnVe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVe.Click
        Dim active_phanmem As New Active_main
        Dim ban_quyen_main As Boolean
        ' Drawing continues only when Kiem_Tra_Ban_Quyen99 returns True. Otherwise the Active_main
        ' dialog is shown modally.
        ban_quyen_main = active_phanmem.Kiem_Tra_Ban_Quyen99()
        If ban_quyen_main = True Then
            If Liv_MB.Items.Count > 0 Then
                ' The length comes from the third column of the last Liv_MB row. Double.Parse
                ' throws here, uncaught, if that cell does not hold a number in the current
                ' culture.
                Lm = Double.Parse(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text.ToString)
                txtL.Text = Lm
            Else
                ' After this message nothing is drawn.
                MsgBox("Chưa có thông tin chiều dài móng!", , "Thông báo")
                Exit Sub
            End If
            ' The form stays hidden after a successful drawing. It is shown again only when
            ' SYS_GET_OUT2 is True after ChonDiemChen, and then nothing is drawn.
            Me.Hide()
            ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt móng băng ..."})
            If SYS_GET_OUT2 = True Then
                Me.Show()
            Else
                ' Both sections are drawn before the layer colours are set and customOverKill1
                ' runs.
                MAT_CAT_NGANG()
                MAT_CAT_DOC_MB()
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ed.WriteMessage("" + vbLf + "Cảm ơn bạn đã sử dụng vallaVan!")
                SetLayerColor_SETUP()
                customOverKill1()
            End If
        Else
            Dim active_form As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_form)
        End If


    End Sub
    Public Sub SetDimensionScaleTo1() ' Kích thước dim
        ' With On Error Resume Next, a failing step is passed over and the next statement is
        ' tried. For example, if the "DIMT70" style does not exist, the table lookup throws and
        ' the later steps run without a record.
        On Error Resume Next
        Dim doc As Document
        Dim db As Database
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim dimTable As DimStyleTable = _
                DirectCast(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
            ' Get the dimstyle 'DIMT70'
            Dim metricDimTableRecord As DimStyleTableRecord = _
                DirectCast(tr.GetObject(dimTable("DIMT70"), OpenMode.ForWrite), DimStyleTableRecord)
            ' Sets dimension overall scale factor to value 1
            metricDimTableRecord.Dimscale = 1
            tr.AddNewlyCreatedDBObject(metricDimTableRecord, True)
            tr.Commit()
        End Using
    End Sub
End Class
