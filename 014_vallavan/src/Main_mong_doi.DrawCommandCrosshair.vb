Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Windows

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    <CommandMethod("MOD_VALLAVAN")>
    Public Sub Ve_mong_doi()
        Using frm As New Main_mong_doi
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End Using
    End Sub
    Private Sub btn_vemong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_vemong.Click
        Dim ban_quyen99 As New Active_main
        If ban_quyen99.Kiem_Tra_Ban_Quyen99 = True Then
            ' The window is hidden before drawing, so it does not cover the drawing while the user
            ' works in it.
            Me.Hide()
            Khoi_Tao_Moi_Truong_Do_Hoa()
            ' The dimension style is created before drawing, so the footing's dimensions can use
            ' it.
            Create_Dim_Style_Sub()
            VE_MONGDOI()
            Dim ed As Editor = _
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            ' Layer colours are set only after the footing has been drawn.
            SetLayerColor_SETUP()
        Else
            ' If the licence check fails, nothing is drawn and the licence window opens instead.
            Dim ban_quyen As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ban_quyen)
        End If

    End Sub


    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Dragging with the left button draws the short black cross directly. Any other movement
        ' only records the position and repaints.
        If e.Button = MouseButtons.Left Then
            ' Nếu nút chuột trái bị nhấn, gọi hàm vẽ đường
            DrawCrosshair(e.Location)
        Else
            ' Kiểm tra nếu chuột nằm trong PictureBox
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(location As Point)
        ' Lấy đối tượng đồ họa từ PictureBox
        Using g As Graphics = PictureBox1.CreateGraphics()
            ' Vẽ nền màu trắng
            g.Clear(Color.White)

            ' Vẽ đường ngang qua vị trí chuột
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)

            ' Vẽ đường dọc qua vị trí chuột
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra nếu chuột nằm trong PictureBox
        If PictureBox1.ClientRectangle.Contains(location) Then
            PictureBox1.Cursor = Cursors.Cross
            ' Paint runs later from the message queue, so it still sees the position stored just
            ' below.
            PictureBox1.Invalidate() ' Kích hoạt sự kiện Paint khi chuột di chuyển

            ' Lưu trữ vị trí chuột để vẽ sau này
            lastMousePosition = location
        Else
            ' Outside the picture the stored position is kept, so the last white lines stay.
            PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' Vẽ đường ngang qua vị trí chuột
        If lastMousePosition <> Point.Empty Then
            ' Reaching 2000 px each way lets the lines span any picture up to that size.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            ' Vẽ đường dọc qua vị trí chuột
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
End Class
