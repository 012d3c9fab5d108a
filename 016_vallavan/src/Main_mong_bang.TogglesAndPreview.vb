' Builds the behaviour of a WinForms dialog hosted in AutoCAD: it shows or hides optional rebar
' inputs to match their check boxes and draws preview images into PictureBoxes. The toggle
' handlers and Checkbox_ok share the same show/hide rules, and Checkbox_ok applies them once at
' load. newbitmap, newbitmap1 and Drawdashdotline share the form fields g and bmp: each bitmap
' method disposes the previous g and points it at a fresh bitmap, and Drawdashdotline draws
' through whatever g currently holds. The PicMB mouse and paint handlers draw a crosshair over the
' preview.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.Geometry

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports cad = Autodesk.AutoCAD.ApplicationServices.Application


Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Private Sub Main_mong_bang_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScaleMode = AutoScaleMode.Dpi
        RestoreFormSetting(Me)
        ' CheckedChanged only fires when a box changes, so this call is what matches control
        ' visibility to the starting check states.
        Checkbox_ok()
        SHOW_ANH()
        Khoi_Tao_sxcad()
    End Sub

    ''' <summary>
    ''' Quantity is set to 2 when the extra layer is on and 0 when it is off, so hidden inputs still
    ''' read as a zero count; the integer is converted to the string "2" or "0".
    ''' </summary>
    Private Sub cb_3_Lop2_CheckedChanged(sender As Object, e As EventArgs) Handles COB_5.CheckedChanged
        If COB_5.Checked = True Then
            Me.txtSL_3_2.Show()
            Me.Label23.Show()
            Me.txtFi_3_2.Show()
            Me.txtSL_3_2.Text = 2
        Else
            Me.txtSL_3_2.Hide()
            Me.Label23.Hide()
            Me.txtFi_3_2.Hide()
            Me.txtSL_3_2.Text = 0
        End If
    End Sub
    Private Sub cb_4_Lop2_CheckedChanged(sender As Object, e As EventArgs) Handles COB_6.CheckedChanged
        If COB_6.Checked = True Then
            Me.txtSL_4_2.Show()
            Me.Label24.Show()
            Me.txtFi_4_2.Show()
            Me.txtSL_4_2.Text = 2
        Else
            Me.txtSL_4_2.Hide()
            Me.Label24.Hide()
            Me.txtFi_4_2.Hide()
            Me.txtSL_4_2.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' One check box drives nine controls here, with the same 2/0 quantity rule as the single-layer
    ''' toggles.
    ''' </summary>
    Private Sub cbThepBoSung_CheckedChanged_1(sender As Object, e As EventArgs) Handles COB_7_8.CheckedChanged

        If COB_7_8.Checked = True Then
            Me.Label33.Show()
            Me.txtSL_6.Show()
            Me.Label32.Show()
            Me.txtFi_6.Show()
            Me.Label36.Show()
            Me.Label35.Show()
            Me.txtFi_7.Show()
            Me.Label34.Show()
            Me.txtA_7.Show()
            Me.txtSL_6.Text = 2

        Else
            Me.Label33.Hide()
            Me.txtSL_6.Hide()
            Me.Label32.Hide()
            Me.txtFi_6.Hide()
            Me.Label36.Hide()
            Me.Label35.Hide()
            Me.txtFi_7.Hide()
            Me.Label34.Hide()
            Me.txtA_7.Hide()
            Me.txtSL_6.Text = 0

        End If
    End Sub
    ''' <summary>
    ''' Repeats the three toggle handlers and adds the cob_thep_BS group; every call resets the
    ''' quantity boxes to 2 or 0, discarding typed values.
    ''' </summary>
    Sub Checkbox_ok()
        If COB_7_8.Checked = True Then
            Me.Label33.Show()
            Me.txtSL_6.Show()
            Me.Label32.Show()
            Me.txtFi_6.Show()
            Me.Label36.Show()
            Me.Label35.Show()
            Me.txtFi_7.Show()
            Me.Label34.Show()
            Me.txtA_7.Show()
            Me.txtSL_6.Text = 2

        Else
            Me.Label33.Hide()
            Me.txtSL_6.Hide()
            Me.Label32.Hide()
            Me.txtFi_6.Hide()
            Me.Label36.Hide()
            Me.Label35.Hide()
            Me.txtFi_7.Hide()
            Me.Label34.Hide()
            Me.txtA_7.Hide()
            Me.txtSL_6.Text = 0

        End If
        ' 2 LỚP 1 THÉP TRÁI,PHẢI
        If COB_6.Checked = True Then
            Me.txtSL_4_2.Show()
            Me.Label24.Show()
            Me.txtFi_4_2.Show()
            Me.txtSL_4_2.Text = 2
        Else
            Me.txtSL_4_2.Hide()
            Me.Label24.Hide()
            Me.txtFi_4_2.Hide()
            Me.txtSL_4_2.Text = 0
        End If
        If COB_5.Checked = True Then
            Me.txtSL_3_2.Show()
            Me.Label23.Show()
            Me.txtFi_3_2.Show()
            Me.txtSL_3_2.Text = 2
        Else
            Me.txtSL_3_2.Hide()
            Me.Label23.Hide()
            Me.txtFi_3_2.Hide()
            Me.txtSL_3_2.Text = 0
        End If 'đóng
        ' When checked, the four fa boxes are refilled with the defaults 2, 14, 6 and 400,
        ' overwriting whatever was entered.
        If cob_thep_BS.Checked = False Then
            Me.la6.Visible = False
            Me.la66.Visible = False
            Me.fa6.Visible = False
            Me.fa66.Visible = False
            Me.la7.Visible = False
            Me.la77.Visible = False
            Me.fa7.Visible = False
            Me.fa77.Visible = False
            Me.la777.Visible = False
        ElseIf cob_thep_BS.Checked = True Then
            Me.la6.Visible = True
            Me.la66.Visible = True
            Me.fa6.Visible = True
            Me.fa66.Visible = True
            Me.la7.Visible = True
            Me.la77.Visible = True
            Me.fa7.Visible = True
            Me.fa77.Visible = True
            Me.la777.Visible = True
            Me.fa6.Text = 2
            Me.fa66.Text = 14
            Me.fa7.Text = 6
            Me.fa77.Text = 400
        End If
    End Sub


    ''' <summary>
    ''' Replaces the box's image with a blank bitmap of the same size and leaves g drawing into it
    ''' through the bmp field.
    ''' </summary>
    Public Sub newbitmap(pic As PictureBox)
        ' Exception in this Catch is the AutoCAD runtime type by the import alias, so only that
        ' type is swallowed here.
        Try
            bmp = New Bitmap(pic.Width, pic.Height)
            ' g is shared with newbitmap1 and Drawdashdotline, so the old Graphics is disposed
            ' before it is replaced.
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bmp)
            Dim rectF1 As New Rectangle(0, 0, pic.Width, pic.Height)
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' The new image is assigned before the old one is disposed, so the box never holds a
            ' disposed image.
            Dim oldImage As System.Drawing.Image = pic.Image
            pic.Image = bmp
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception

        End Try
    End Sub
#Region "Crosshair effect in pictur"
    ''' <summary>
    ''' With the left button held the cross is drawn straight to the screen; otherwise only the
    ''' stored position is updated and a repaint is requested.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PicMB.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' CreateGraphics draws on the control surface, not on pic.Image, so Clear whites out the
    ''' preview until the next Paint restores it.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        ' Vẽ dấu thập trên PictureBox
        Using g As Graphics = PicMB.CreateGraphics()
            g.Clear(Color.White) ' Xóa dấu thập cũ
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub
    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra xem vị trí có nằm trong vùng hiển thị của PictureBox không
        If PicMB.ClientRectangle.Contains(location) Then
            ' Nếu trong vùng hiển thị, thay đổi biểu tượng con chuột và cập nhật vị trí dấu thập
            PicMB.Cursor = Cursors.Cross
            ' The repaint is only queued, so Paint runs after lastMousePosition is assigned below
            ' and sees the new point.
            PicMB.Invalidate() ' Yêu cầu vẽ lại PictureBox để vẽ dấu thập

            ' Cập nhật vị trí cuối cùng
            lastMousePosition = location
        Else
            ' Nếu ra khỏi vùng hiển thị, trả về biểu tượng con chuột mặc định
            PicMB.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PicMB.Paint

        ' Point.Empty is (0,0), so a pointer exactly at the top-left corner draws no lines; the
        ' ±2000 px reach spans the box.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Draws a rounded rectangle with a 5 px margin and corner radii x and y, plus a vertical
    ''' dash-dot centre line; for a 201 px width, CInt(100.5) rounds to 100.
    ''' </summary>
    Public Sub newbitmap1(pic As PictureBox)
        algleft = 5
        Try
            Dim bmp_1 As New Bitmap(pic.Width, pic.Height)
            ' From here g draws into bmp_1; the bmp field keeps whatever bitmap it held before.
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bmp_1)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Drawdashdotline(New Point(CInt(pic.Width / 2), 5), New Point(CInt(pic.Width / 2), pic.Height - 5), 15.4)
            ' Width 200, height 100, x=20, y=10 gives p(0)=(25,5), p(1)=(175,5), p(2)=(195,15),
            ' p(7)=(5,15).
            Dim p(7) As Point
            p(0) = New Point(x + 5, 5)
            p(1) = New Point(pic.Width - x - 5, 5)
            p(2) = New Point(pic.Width - 5, y + 5)
            p(3) = New Point(pic.Width - 5, pic.Height - y - 5)
            p(4) = New Point(pic.Width - x - 5, pic.Height - 5)
            p(5) = New Point(x + 5, pic.Height - 5)
            p(6) = New Point(5, pic.Height - y - 5)
            p(7) = New Point(5, y + 5)
            g.DrawLine(Pens.OrangeRed, p(0), p(1))
            g.DrawLine(Pens.OrangeRed, p(2), p(3))
            g.DrawLine(Pens.OrangeRed, p(4), p(5))
            g.DrawLine(Pens.OrangeRed, p(6), p(7))

            ' With y pointing down, angles run clockwise; the top-left arc sweeps 180 to 270
            ' inside (5,5,40,20), joining p(7) at (5,15) to p(0) at (25,5).
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)


            ' Same swap-then-dispose order as newbitmap; on any error the Catch below leaves the
            ' previous image in place.
            Dim oldImage As Image = pic.Image
            pic.Image = bmp_1
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws through the shared g, so a caller must have assigned g first, as newbitmap1 does; d
    ''' must be positive or the For loop never ends.
    ''' </summary>
    Public Sub Drawdashdotline(p1 As Point, p2 As Point, d As Double)
        Dim i As Integer
        For k As Double = p1.Y To p2.Y Step d
            ' Each dash is d long and shifted 10*i further down, leaving a 10 px gap; with p1.Y=5
            ' and d=15.4 the dashes run 5 to 20, then 30 to 46.
            g.DrawLine(Pens.DimGray, p1.X, CInt(k + 10 * i), p2.X, CInt(k + d + 10 * i))

            ' The short dot starts 4 px past the dash end and is left out once k comes within 7*d
            ' of p2.Y.
            If k < p2.Y - d * 7 Then
                g.DrawLine(Pens.DimGray, p1.X, CInt(k + d + 10 * i) + 4, p2.X, CInt(k + d + 10 * i) + 6)
            End If
            i = i + 1
        Next
    End Sub
End Class
