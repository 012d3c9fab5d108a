Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    Public Sub ve_ky_hieu()
        ' Any failing call is skipped and the next statement still runs, so the remaining callouts
        ' are still placed after an error.
        On Error Resume Next

        Dim p As Autodesk.AutoCAD.Geometry.Point3d
        p = Autodesk.AutoCAD.Geometry.Point3d.Origin
        ChonDiemChen(p, pt, {"Chọn vị trí đặt mặt cắt dầm..."})
        If Err.Number <> 0 OrElse SYS_GET_OUT2 Then Exit Sub
        ' "%%c" is AutoCAD's diameter code, so the text shows a diameter sign, 12,
        ' ky_hieu_rai_thep_MD, then 200.
        KHT_tren_trai_1(0, 0, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        ' Each pair uses the same X and Y offset from pt, so the samples step diagonally; the
        ' third argument alternates 0 and 200.
        KHT_tren_trai_1(1000, 1000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_duoi_trai_1(2000, 2000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_duoi_trai_1(4000, 4000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_tren_phai_1(6000, 6000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_tren_phai_1(8000, 8000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_duoi_phai_1(10000, 10000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_duoi_phai_1(12000, 12000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

    End Sub

    Private Sub Main_be_Load(sender As System.Object, e As System.EventArgs)
        RestoreFormSetting(Me)
        Khoi_Tao_vallavan()
    End Sub

    Private Sub Main_be_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
        SaveFormSertting(Me, "BEPHOT")
    End Sub


    Private Sub tsb_zalo_Click(sender As System.Object, e As System.EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As System.Object, e As System.EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As System.Object, e As System.EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As System.Object, e As System.EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub

    Private Sub tsb_link_video_Click(sender As System.Object, e As System.EventArgs) Handles tsb_link_video.Click
        ' Marks the label so it shows in the visited-link color.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VBP)
    End Sub

    Private Sub tsb_cad_Click(sender As System.Object, e As System.EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

    Private lastMousePosition As Point

    ' Khi di chuyển chuột
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic_be_3_ngan1.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Kiểm tra nếu nhấn giữ chuột trái, vẽ chữ thập ở vị trí chuột hiện tại
            DrawCrosshair(e.Location)
        Else
            ' Nếu không nhấn giữ chuột trái, chỉ cập nhật vị trí chuột thành biểu tượng chữ thập
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ' Hàm vẽ chữ thập
    Private Sub DrawCrosshair(location As Point)
        ' Vẽ chữ thập ở vị trí chuột hiện tại
        Using g As Graphics = Pic_be_3_ngan1.CreateGraphics()
            ' Graphics from CreateGraphics are not kept, so this cross and the cleared background
            ' last only until the next Paint.
            g.Clear(Color.White) ' Xóa nền trước khi vẽ
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ' Hàm cập nhật vị trí chữ thập
    Private Sub UpdateCrosshairPosition(location As Point)
        ' Cập nhật vị trí lưu trữ của chữ thập khi chuột di chuyển
        If Pic_be_3_ngan1.ClientRectangle.Contains(location) Then
            Pic_be_3_ngan1.Cursor = Cursors.Cross ' Đặt con trỏ chuột thành biểu tượng chữ thập
            ' Invalidate only queues a repaint, so the position saved on the next line is already
            ' set when Paint runs.
            Pic_be_3_ngan1.Invalidate() ' Kích hoạt sự kiện Paint để vẽ chữ thập
            lastMousePosition = location ' Lưu lại vị trí con trỏ chuột cuối cùng
        Else
            Pic_be_3_ngan1.Cursor = Cursors.Default ' Nếu con trỏ chuột nằm ngoài vùng PictureBox, chuyển lại thành con trỏ mặc định
        End If
    End Sub

    ' Sự kiện Paint để vẽ lại chữ thập
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles Pic_be_3_ngan1.Paint
        ' Vẽ chữ thập tại vị trí lưu trữ của chữ thập khi có sự kiện Paint diễn ra
        If lastMousePosition <> Point.Empty Then
            ' Lines reach 2000 px each way so they span the whole picture from any cursor
            ' position.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

    Private Sub bTKL_cad_Click(sender As System.Object, e As System.EventArgs) Handles bTKL_cad.Click
        ' The dialog closes before the command is sent, so it is gone when the command starts.
        Me.Close()

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space ends the command like Enter. The command is queued and runs after
        ' this handler returns, with echo off.
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub
End Class
