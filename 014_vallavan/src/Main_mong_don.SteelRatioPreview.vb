' Computes and shows the reinforcement ratio of a column section from the form's text boxes, and
' handles drawing on PictureBox1. The load handler runs the calculation once, before the other
' setup calls. Mouse moves either draw a short crosshair straight onto the control or record the
' pointer so that the Paint handler can draw full-width guide lines. The class-level fields g, x,
' y and lastMousePosition tie the drawing methods together: newbitmap binds g to a fresh bitmap,
' and Drawdashdotline draws through that same g.
Imports System.Math
Imports Acad = Autodesk.AutoCAD
Imports System.Drawing.Drawing2D


Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form


#Region "Load Form Du Lieu - Marco act_title"
    ''' <summary>
    ''' HamLuong reads the text boxes as they stand at this point, and the calls after it do not
    ''' recompute the labels.
    ''' </summary>
    Private Sub Main_MongDon_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call HamLuong()
        Call Main1()
        RestoreFormSetting(Me)

        Open_Data_text()
    End Sub
#End Region

#Region "Caculate HamLuongCoThep"
    Public Sub HamLuong()
        Try
            Dim a, b, nx, ny As Decimal
            ' Text converts to Decimal implicitly, so empty or non-numeric input throws. The empty
            ' Catch swallows it, and the labels set after the failing line keep their old text.
            Dim DK As Decimal = txt_DK_Thep1.Text
            nx = Me.txt_SL_Thep_Cx1.Text
            ny = Me.txt_SL_Thep_Cy1.Text
            a = Me.txt_Xcot1.Text
            b = Me.txt_Ycot1.Text
            txt_X11.Text = a / 2
            txt_Y11.Text = b / 2

            lbl_SL.Text = "- Đang sử dụng: " & nx + ny & " thanh đường kính D" & DK

            ' DK is divided by 10 to turn a diameter in mm into cm, then π·d²/4 per bar is
            ' multiplied by the bar count. For example, D16 with 8 bars gives π·2.56/4·8 = 16.08
            ' cm².
            Dim fe As Decimal = Math.Round(Math.PI * ((DK / 10) * (DK / 10)) / 4 * (nx + ny), 2)
            lbl_dientich.Text = "- Tổng diện tích cốt thép là: " & fe & " cm2"

            ' The cm² area is divided by a·b and multiplied by 10000 to give a percentage when a
            ' and b are in mm. For example, 16.08/(400·400)·10000 = 1.01 %. A zero a or b throws
            ' here, after the area label has already been updated.
            lbl_hamluong.Text = "- Hàm lượng cốt thép là : " & Math.Round(Math.PI * ((DK / 10) * (DK / 10)) / 4 * (nx + ny) / (a * b) * 10000, 2) & " %"
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "VẼ DRAW 1sec LINE OF CROOSHAIR CURSON 20px-50px/PictureBox1.Image"
    ''' <summary>
    ''' Each step draws through the shared g, so newbitmap must have run first. The i term shifts
    ''' every segment 10 px further down. With d = 20, the first pass draws 0–20 and then 24–26, and
    ''' the second draws 30–50. The short extra tick is left out on the last 7 steps.
    ''' </summary>
    Public Sub Drawdashdotline(ByVal p1 As Point, p2 As Point, d As Double)
        Dim i As Integer
        For h As Double = p1.Y To p2.Y Step d
            g.DrawLine(System.Drawing.Pens.White, p1.X, CInt(h + 10 * i), p2.X, CInt(h + d + 10 * i))
            If h < p2.Y - d * 7 Then
                g.DrawLine(System.Drawing.Pens.White, p1.X, CInt(h + d + 10 * i) + 4, p2.X, CInt(h + d + 10 * i) + 6)
            End If
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Holding the left button paints immediately through CreateGraphics. Otherwise only the
    ''' position is stored and a repaint is queued.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Kiểm tra xem chuột có đang nhấn giữ nút trái hay không
        If e.Button = MouseButtons.Left Then
            ' Vẽ lại vị trí mới của đường kẻ ngang
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    Private Sub DrawCrosshair(location As Point)
        ' Xóa hình cũ và vẽ đường kẻ ngang mới
        Using g = PictureBox1.CreateGraphics()
            ' Clearing wipes the whole control surface, including its image, until the next
            ' repaint.
            g.Clear(Color.White) ' Xóa nền
            g.DrawLine(Pens.Black, location.X - 20, location.Y,
                       location.X + 20, location.Y) 'vẽ đường ngang
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X,
                       location.Y + 20) 'vẽ đường dọc
        End Using
    End Sub
    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra xem chuột nằm trên PictureBox hay không
        If PictureBox1.ClientRectangle.Contains(location) Then
            ' Đưa chương trình về trạng thái vẽ đường kẻ ngang
            PictureBox1.Cursor = Cursors.Cross
            PictureBox1.Invalidate()
            ' Paint runs later from the message loop, so it still sees this newly stored value.
            lastMousePosition = location
        Else
            ' Khôi phục con trỏ mặc định
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' Vẽ đường kẻ ngang dựa trên vị trí cuối cùng của chuột
        If lastMousePosition <> Point.Empty Then
            ' The ±2000 px reach makes the lines span the control.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y,
                           lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000,
        lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' Builds an outline with corner radii x and y inside a 5 px margin. Straight edges join
    ''' p(0)–p(7), and quarter arcs fill the corners. Width or height of zero makes the Bitmap
    ''' constructor throw, and the Catch swallows it.
    ''' </summary>
    Sub newbitmap(ByVal pic As PictureBox)
        Try
            Dim bm As Bitmap = New Bitmap(pic.Width, pic.Height)
            g = Graphics.FromImage(bm)
            g.SmoothingMode = SmoothingMode.AntiAlias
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
            ' The bounding box 2x·2y, swept from 180° for 90°, runs from (5, y+5) to (x+5, 5).
            ' With x = y = 10 that gives (5,15) to (15,5), meeting p(7) and p(0).
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)

            ' g stays bound to bm, so later drawing through g lands on this image.
            pic.Image = bm
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
