' Runs the Main_be form's event handlers and one symbol-drawing command. ve_ky_hieu asks for an
' insertion point and then draws eight symbols relative to it with fixed offsets. Loading the form
' restores saved control settings and prepares the graphics environment and dimension styles, and
' closing saves the settings under the same key. The social-link pictures open external targets
' and grow while hovered, all sharing one saved size field. PictureBox1's mouse and paint handlers
' together draw a crosshair that follows the pointer.
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing

Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calls each of the four KHT_ routines twice, first with a third argument of 0 and then 200.
    ''' The first two arguments rise 0, 1000, 2000, 4000 and so on up to 12000, and every call
    ''' receives the picked point's X and Y.
    ''' </summary>
    Public Sub ve_ky_hieu()
        ' Any failing drawing step is skipped and the next call still runs; a failed or
        ' cancelled point pick ends the command.
        On Error Resume Next
        ChonDiemChen(Point3d.Origin, pt)
        ' Because errors are suppressed, Err.Number must be read straight after the pick, before
        ' the next call can change it.
        If Err.Number <> 0 OrElse SYS_GET_OUT2 Then Exit Sub
        KHT_tren_trai_1(0, 0, 0, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_tren_trai_1(1000, 1000, 200, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_duoi_trai_1(2000, 2000, 0, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_duoi_trai_1(4000, 4000, 200, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_tren_phai_1(6000, 6000, 0, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_tren_phai_1(8000, 8000, 200, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_duoi_phai_1(10000, 10000, 0, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
        KHT_duoi_phai_1(12000, 12000, 200, KieuLa("DIM"), 70, ip, "1", 70, 0.7, KieuLa("TEXT"), pt.X, pt.Y)
    End Sub
    ''' <summary>
    ''' Settings are restored before the environment and dimension styles are set up, and
    ''' "S.DIM.T100" is created last, after Create_Dim_Style_Sub.
    ''' </summary>
    Private Sub Main_be_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call LoadAllSettings("vallaVan\Be_Phot_be_nuoc", Me)
        Khoi_Tao_Moi_Truong_Do_Hoa()
        Create_Dim_Style_Sub()
        Create_Dim_Style_OK("S.DIM.T100")
    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        ' Marks the link as visited, then hands the address to the shell, which opens it in the
        ' default handler.
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PL00000000000000000000000000000000")
    End Sub

    Private Sub Main_be_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Uses the same key string as the load handler, so values saved here are the ones restored
        ' on the next load.
        Call SaveAllSettings("vallaVan\Be_Phot_be_nuoc", Me)
    End Sub

#Region " Link External "

    Private Sub pic_vallaVan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.Click
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub


    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

#End Region

#Region " Hieu_ung_Size_Icon "

    ''' <summary>
    ''' initialSize is shared by all four pictures, so each MouseEnter overwrites it and the
    ''' matching MouseLeave restores it. For example, a 50x40 picture grows to 55x44.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

#End Region

#Region " Don_dau_thap_cho_Picbox "


    ''' <summary>
    ''' During a left-button drag the crosshair is painted at once. Otherwise only the stored
    ''' position changes and a repaint is requested.
    ''' </summary>
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Vẽ chữ thập màu đen tại vị trí chuột hiện tại
            DrawCrosshair(e.Location)
        Else
            ' Cập nhật vị trí chữ thập theo di chuyển của chuột
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(ByVal location As Point)
        ' Graphics from CreateGraphics is not kept between paints, so the next Invalidate repaint
        ' can wipe this crosshair. The box is cleared to white, then 20-pixel arms are drawn; at
        ' (100,50) the horizontal line runs from X 80 to 120.
        Using g As Graphics = PictureBox1.CreateGraphics
            g.Clear(Color.White) ' Xóa nền trước khi vẽ mới
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        ' When the pointer leaves the client area, only the cursor is reset. lastMousePosition
        ' keeps its last inside value, and no repaint is requested.
        If PictureBox1.ClientRectangle.Contains(location) Then ' Kiểm tra nếu chuột nằm trong PictureBox
            PictureBox1.Cursor = Cursors.Cross ' Đổi con trỏ thành hình dấu cộng
            PictureBox1.Invalidate()
            lastMousePosition = location
        Else
            PictureBox1.Cursor = Cursors.Default ' Đặt lại con trỏ mặc định
        End If
    End Sub

    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

#End Region
End Class
