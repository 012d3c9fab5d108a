' Draws a scaled plan preview of the grid axes listed in Liv_X and Liv_Y (third column holds each
' axis coordinate, second the span label, item text the bubble name) onto a bitmap in PictureBox1,
' and sends the grid to AutoCAD on export. Mouse drag changes the pan offsets mox/moy, and the
' zoom buttons, track bar, restore and double click change k. Every one of these handlers then
' calls Main, which rebuilds the bitmap through newbtimap and redraws the whole plan from the
' lists. The white crosshair is painted over the bitmap in the Paint handler, using
' lastMousePosition stored on plain mouse moves.
Imports Autodesk.AutoCAD.EditorInput
Imports Excel = Microsoft.Office.Interop.Excel  ' add COM "Microsoft Excel 14.0 Object Library" reference in Solution Explorer
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    '==Create ,Save image

    Public Sub newbtimap(ByVal pic As PictureBox)

        ' Disposing g first releases the drawing surface of the previous bitmap before g is
        ' pointed at the new one.
        If g IsNot Nothing Then g.Dispose()
        Dim oldBmp As Image = pic.Image
        ' The bitmap is sized to the control's current size, so a resized PictureBox gets a
        ' matching canvas on the next redraw.
        bmp = New Bitmap(pic.Width, pic.Height)
        g = Graphics.FromImage(bmp)
        g.SmoothingMode = SmoothingMode.AntiAlias
        pic.Image = bmp
        ' The old image is disposed only after the new bitmap is assigned, so the PictureBox never
        ' holds a disposed image.
        If oldBmp IsNot Nothing Then oldBmp.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the larger value; on a tie y is returned, which is equal anyway.
    ''' </summary>
    Public Function Max(ByVal x As Double, ByVal y As Double) As Double
        If x <= y Then Return y Else Return x
    End Function

    ''' <summary>
    ''' Runs alongside PictureBox1_MouseMove, which handles the same event, so each move both
    ''' updates the crosshair and the coordinate label or pan.
    ''' </summary>
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then


            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)

        End If

    End Sub
    ''' <summary>
    ''' Draws straight onto the control surface, not the bitmap, clearing it white and drawing a
    ''' 40-pixel cross; the next repaint of PictureBox1 replaces this with the bitmap.
    ''' </summary>
    Private Sub DrawCrosshair(ByVal location As Point)
        ' Draws the crosshair.

        ' Create a Graphics object for the PictureBox1 control.
        Using g As Graphics = PictureBox1.CreateGraphics()

            g.Clear(Color.White)

            ' Draw the horizontal and vertical lines for the crosshair.
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20 _
                , location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X _
                , location.Y + 20)


        End Using

    End Sub ' DrawCrosshair

    ''' <summary>
    ''' Inside the client area the cursor becomes a cross and a repaint is queued; the position is
    ''' stored before that queued Paint runs, so the crosshair uses the new point.
    ''' </summary>
    Private Sub UpdateCrosshairPosition(ByVal location As Point)

        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            PictureBox1.Invalidate()
            lastMousePosition = location

        Else
            PictureBox1.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Draws 4000-pixel white lines through the last stored point, which reach past any edge of the
    ''' picture.
    ''' </summary>
    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint


        ' Point.Empty is (0,0), so nothing is drawn until a move is stored, and also when the
        ' stored point is exactly the top-left pixel.
        If lastMousePosition <> Point.Empty Then

            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000 _
                , lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X _
                , lastMousePosition.Y + 2000)
        End If

    End Sub

    ''' <summary>
    ''' Callers set k, mox and moy first; Main reads them and redraws the whole plan on a fresh
    ''' black bitmap.
    ''' </summary>
    Public Sub Main()
        Try
            newbtimap(PictureBox1)
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox1.Width, PictureBox1.Height)


            Dim sizeKhungX As Integer
            Dim sizeKhungY As Integer

            Dim maxX As Double
            Dim maxY As Double

            Try
                ' The last row is taken as the largest coordinate; an empty list or unreadable
                ' text falls back to 3000.
                maxX = CDbl(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text)
            Catch
                maxX = 3000

            End Try
            Try
                maxY = CDbl(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text)
            Catch
                maxY = 3000

            End Try
            ' Chon kich thuoc mat bang tang dan tu 1 den 10 theo Tracbar1
            u = k / Max(maxX, maxY)
            ' u is pixels per plan unit, fitting the larger extent into k pixels. Example: k=400,
            ' maxX=6000, maxY=3000 gives u≈0.0667, a frame of 400 by 200 pixels.
            sizeKhungX = CInt(maxX * u)
            sizeKhungY = CInt(maxY * u)
            ' Centres the frame before panning: with a 650 by 550 box, the frame above gives
            ' Leftalg=125 and Topalg=175.
            Leftalg = (PictureBox1.Width - sizeKhungX) / 2
            Topalg = (PictureBox1.Height - sizeKhungY) / 2
            ' Ve khung mat bang

            Dim penKhung As New Pen(Color.YellowGreen, 1)
            Dim penTruc As New Pen(Color.YellowGreen, 2)
            Dim penDuoi As New Pen(Color.CadetBlue, 1)
            ' Every drawn item adds mox/moy, so panning shifts the whole plan together.
            g.DrawRectangle(penKhung, Leftalg + mox, Topalg + moy, sizeKhungX, sizeKhungY)


            '==Ve cac duong duoi he truc X va vẽ he truc X
            Dim pen As System.Drawing.Pen = New Pen(Color.CadetBlue, 1)
            pen.EndCap = LineCap.ArrowAnchor

            If Liv_X.Items.Count > 0 Then
                ' Each X axis sits at Leftalg plus its coordinate times u: a thick line across the
                ' frame height and a thin 50-pixel leader below the frame bottom.
                For i = 0 To Liv_X.Items.Count - 1
                    ' duong duoi

                    g.DrawLine(penDuoi, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg) + moy, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg + 50) + moy)
                    '==Ve cac duong tu khung len X
                    g.DrawLine(penTruc, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, Topalg + moy, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg) + moy)


                    ' Spans exist only between consecutive axes, so the last axis gets no
                    ' dimension line.
                    If i < Liv_X.Items.Count - 1 Then
                        ' The dimension line is drawn twice in opposite directions so the arrow
                        ' cap lands on both ends, 40 pixels below the frame.
                        g.DrawLine(pen, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg + 40) + moy, CInt(Leftalg + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg + 40) + moy)
                        g.DrawLine(pen, CInt(Leftalg + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg + 40) + moy, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, CInt(PictureBox1.Height - Topalg + 40) + moy)
                        ' The span label from the next row is centred between the two axis
                        ' positions by subtracting its measured width and halving.
                        g.DrawString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font, System.Drawing.Brushes.Cyan, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + _
                                             (CInt(Leftalg + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u - 5) - CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - 5) - g.MeasureString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font).Width) / 2 + mox, CSng(PictureBox1.Height - Topalg + 40 - 14) + moy)

                    End If

                    Dim Databim As Integer
                    Dim Databi As Integer
                    ' The bubble diameter is the larger of the label's width and height plus 4
                    ' pixels, so the circle fits the text both ways.
                    Databim = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Width
                    Databi = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Height

                    ' The circle is centred horizontally on the axis and starts 53 pixels below
                    ' the frame bottom, just past the 50-pixel leader.
                    g.DrawEllipse(penKhung, CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - (Math.Max(Databim, Databi) + 4) / 2) + mox, CInt(PictureBox1.Height - Topalg + 53) + moy, Math.Max(Databim, Databi) + 4, Math.Max(Databim, Databi) + 4)
                    g.DrawString(Liv_X.Items(i).Text, Liv_X.Font, System.Drawing.Brushes.Cyan, CSng(CInt(Leftalg + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - Databim / 2) + mox), CSng(PictureBox1.Height - Topalg + 53 + (Math.Max(Databim, Databi) + 4 - Databi) / 2 + moy))

                Next
            End If
            If Liv_Y.Items.Count > 0 Then
                For i = 0 To Liv_Y.Items.Count - 1
                    ' Y coordinates are measured upward from the frame bottom (Height minus
                    ' Topalg), so a larger value is drawn higher. The thin leader runs from 50
                    ' pixels left of the frame to its left edge.
                    g.DrawLine(penDuoi, CInt(Leftalg - 50) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy, Leftalg + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy)
                    g.DrawLine(penTruc, Leftalg + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy, CInt(PictureBox1.Width - Leftalg) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy)

                    ' Same paired-arrow dimension as for X, drawn vertically 40 pixels left of the
                    ' frame.
                    If i < Liv_Y.Items.Count - 1 Then
                        g.DrawLine(pen, CInt(Leftalg - 40) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy, CInt(Leftalg - 40) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) + moy)
                        g.DrawLine(pen, CInt(Leftalg - 40) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) + moy, CInt(Leftalg - 40) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy)


                        Dim strFormat As New StringFormat
                        strFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        ' DirectionVertical rotates the span label, and its measured width is used
                        ' to centre it along the vertical span.
                        g.DrawString(Liv_Y.Items(i + 1).SubItems(1).Text, Liv_X.Font, System.Drawing.Brushes.Cyan, CSng(Leftalg - 40) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + _
                                        ((CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) - CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u)) - g.MeasureString(Liv_Y.Items(i + 1).SubItems(1).Text, Liv_Y.Font).Width) / 2 + moy, strFormat)
                        strFormat.Dispose()

                    End If


                    Dim Databim As Integer
                    Dim Databi As Integer
                    Databim = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Width
                    Databi = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Height


                    ' The bubble sits 3 pixels left of the leader's outer end and is centred
                    ' vertically on the axis line.
                    g.DrawEllipse(penKhung, CInt(Leftalg - 50) - 3 - CInt(Math.Max(Databim, Databi) + 4) + mox, CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u - (Math.Max(Databim, Databi) + 4) / 2) + moy, Math.Max(Databim, Databi) + 4, Math.Max(Databim, Databi) + 4)
                    g.DrawString(Liv_Y.Items(i).Text, Liv_Y.Font, System.Drawing.Brushes.Cyan, CSng(Leftalg - 50 - 3 - (Math.Max(Databim, Databi) + 4) + (Math.Max(Databim, Databi) + 4 - Databim) / 2 + mox), CSng(CInt(PictureBox1.Height - Topalg - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u - (Math.Max(Databim, Databi) + 4) / 2) + ((Math.Max(Databim, Databi) + 4 - Databi) / 2 + moy)))


                Next
            End If
            pen.Dispose()
            penKhung.Dispose()
            penTruc.Dispose()
            penDuoi.Dispose()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' m_D stores the press point minus the current pan, so pan = mouse minus m_D keeps the plan
    ''' fixed under the cursor. Example: mox=30, press at x=100 gives m_D.X=70; moving to 150 sets
    ''' mox=80.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        mov = True
        m_D = New Point(e.X - mox, e.Y - moy)
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' The label shows mouse position with the pan removed, in pixels, not plan units.
        lb_pixel.Text = ("Tọa độ: (" & (e.X - mox).ToString & " , " & (e.Y - moy).ToString & ")")

        If mov = True Then
            Me.Cursor = Cursors.Hand
            mox = e.X - m_D.X
            moy = e.Y - m_D.Y
            ' Each move event while dragging rebuilds the full bitmap.
            Main()
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        mov = False
        Me.Cursor = Cursors.Default
        Main()
    End Sub

    Private Sub btn_ThuNho_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ThuNho.Click

        Try
            ' Setting a value outside the track bar's range throws, and the empty Catch skips the
            ' k update and redraw, so zoom simply stops at the limit.
            TrackBar1.Value -= 1
            ' At level 1 k leaves 150 pixels of margin around the larger plan extent (75 each
            ' side); level n multiplies the scale by n.
            k = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
            Main()
        Catch
        End Try
    End Sub

    Private Sub btn_PhongTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_PhongTo.Click

        Try
            TrackBar1.Value += 1
            k = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
            Main()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Resets to no pan and level 1, the same as double clicking the picture.
    ''' </summary>
    Private Sub btn_Restore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Restore.Click
        mox = 0
        moy = 0
        TrackBar1.Value = 1
        k = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Main()
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick

        mox = 0
        moy = 0
        TrackBar1.Value = 1
        k = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Main()
    End Sub

    ''' <summary>
    ''' Scrolling resets the pan to moxo/moyo rather than keeping the current drag offset.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar1.Scroll
        mox = moxo
        moy = moyo
        k = (Math.Min(PictureBox1.Width, PictureBox1.Height) - 150) * TrackBar1.Value
        Main()
    End Sub

    Private Sub btn_xuat_ban_ve_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_xuat_ban_ve.Click

        ' Called before validation, so it runs even when export stops with a message.
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()

        Try
            ' Both axis lists must be non-empty; the Y list is checked first.
            If Liv_Y.Items.Count = 0 Then
                MsgBox("Chưa nhập hệ trục theo phương Y!", MsgBoxStyle.Exclamation, "Thông báo")
                Exit Sub
            ElseIf Liv_X.Items.Count = 0 Then
                MsgBox("Chưa nhập hệ trục theo phương X!", MsgBoxStyle.Exclamation, "Thông báo")
                Exit Sub

            Else
                ' The form is hidden so the user can pick the insertion point in the drawing; the
                ' point is stored in mdl_mongdon.pt.
                Me.Hide()
                mdlVeMatBang.GetPoint(Point3d.Origin, mdl_mongdon.pt, New String() {"Chọn điểm chèn..."})
                ' The drawing steps run in this order; only AutoCAD runtime exceptions are caught
                ' and shown, and any other exception leaves the handler before Close.
                Drawwing_Axis()

                Drawwing_Axis1()
                vedam_vecot()
                customOverKill1()

                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")
                mdl_SETUP.SetLayerColor_SETUP()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Thông báo !")
        End Try
        ' This runs after the drawing steps or an AutoCAD error, but not after a validation message.
        Me.Close()
    End Sub


End Class
