' Handles the Main_be form's load and close, its toolbar links, and a crosshair preview over
' Pic_be_3_ngan1, and places eight KHT_ label calls at a picked point in AutoCAD. Settings are
' restored on load and saved on close under the key "BEPHOT". Moving the mouse with the left
' button held draws a small black cross straight onto the picture box. Otherwise the position is
' stored and a repaint is queued, which draws long white lines through it. The bTKL_cad button
' closes the form first and then queues a command in the active document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    Public Sub ve_ky_hieu()
        ' An error in a drawing step is skipped and the next step still runs; a failed pick ends the command.
        On Error Resume Next

        ' ChonDiemChen receives pt, and every later call uses pt as its base point.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt mặt cắt dầm...")
        If Err.Number <> 0 OrElse SYS_GET_OUT2 Then Exit Sub

        ' Each KHT_ routine is called twice, once with 0 and once with 200 as its third argument,
        ' while the first two arguments step through 0, 1000, 2000, 4000 up to 12000. The text is
        ' "%%c12", then ky_hieu_rai_thep_MD, then "200"; %%c is AutoCAD's diameter-symbol code.
        KHT_tren_trai_1(0, 0, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_tren_trai_1(1000, 1000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_duoi_trai_1(2000, 2000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_duoi_trai_1(4000, 4000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_tren_phai_1(6000, 6000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_tren_phai_1(8000, 8000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_duoi_phai_1(10000, 10000, 0, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KHT_duoi_phai_1(12000, 12000, 200, LA_DIM, caochu_MD, "%%c" & 12 & ky_hieu_rai_thep_MD & 200, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

    End Sub

    Private Sub Main_be_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub

    Private Sub Main_be_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, "BEPHOT")
    End Sub

    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VBP)
    End Sub
    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic_be_3_ngan1.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = Pic_be_3_ngan1.CreateGraphics()

            ' Drawing through CreateGraphics is not kept, so the next Paint of the control draws
            ' over this cross.
            g.Clear(Color.White)

            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)

        If Pic_be_3_ngan1.ClientRectangle.Contains(location) Then

            Pic_be_3_ngan1.Cursor = Cursors.Cross

            ' Invalidate only queues a repaint, so lastMousePosition is stored in time for
            ' Picture_2_Paint to use it.
            Pic_be_3_ngan1.Invalidate()

            lastMousePosition = location

        Else

            ' The stored position stays unchanged here, so the last lines drawn keep that
            ' position.
            Pic_be_3_ngan1.Cursor = Cursors.Default

        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles Pic_be_3_ngan1.Paint

        ' Point.Empty is (0,0), so a cursor stored exactly at the top-left pixel draws nothing.
        ' Each line reaches 2000 pixels both ways: at x=50 the horizontal line runs from -1950 to
        ' 2050.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter, which starts the command. SendStringToExecute only
        ' queues the string, so the command runs after this handler returns.
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub

End Class
