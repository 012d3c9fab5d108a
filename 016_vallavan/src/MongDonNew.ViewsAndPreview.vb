Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    '-------------------------

    Private Sub TS_sl_excel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_OpenAI.Click
        ' Hidden first so the user can pick the insertion point in the drawing behind the form.
        Me.Hide()

        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Filter = "All files (*.*)|*.*"
        openFileDialog.Multiselect = False

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            Dim selectedFilePath As String = openFileDialog.FileName

            Dim linesFromFile As String() = IO.File.ReadAllLines(selectedFilePath) ' Đọc tất cả các dòng từ tệp vào một mảng chuỗi

            For Each line As String In linesFromFile

                ' Each line holds one footing as 44 "$"-separated fields (0 to 43), and every
                ' field is passed on, so a line with fewer fields is skipped. Fields 3 and 4 are
                ' also used as numbers to offset the side views by twice their value.
                Dim values As String() = line.Split(New String() {"$"}, StringSplitOptions.None) ' Chia một chuỗi thành mảng các giá trị dựa trên ký tự phân tách $
                If values.Length < 44 Then Continue For
                ' giải mã từng dòng dựa theo cấu trúc dữ liệu đã xuất ra

                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                ' The drawing is changed from a form event, so the document lock is taken around
                ' every footing.
                Using doc.LockDocument()
                    ' A new list for each line, so each footing gets its own steel table with a
                    ' single row.
                    Dim CauKienList As New List(Of Mat_Bang_Dam.CauKienInfor) ' tạo 1 hàng mới để thống kê thép
                    ' One point is asked for each line of the file, so a file with several
                    ' footings prompts several times.
                    ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt móng..."})
                    ' Cancelling the pick shows the form again and leaves the sub at once, skipping
                    ' the remaining lines and the Me.Close below.
                    If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

                    ' tạo móng đơn
                    cls_mongDonNew.VeMongMD_Open(pt.X, pt.Y, values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7),
                                              values(8), values(9), values(10), values(11), values(12), values(13), values(14),
                                              values(15), values(16), values(17), values(18), values(19), values(20), values(21),
                                              values(22), values(23), values(24), values(25), values(26), values(27), values(28), values(29), values(30), values(31), values(32), values(33), values(34), values(35), values(36), values(37), values(38), values(39), values(40), values(41), values(42), values(43))
                    'tạo móng C đơn
                    cls_mongDonNew.VeMongMC_Open(pt.X + 2 * values(3), pt.Y, values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7),
                                         values(8), values(9), values(10), values(11), values(12), values(13), values(14),
                                         values(15), values(16), values(17), values(18), values(19), values(20), values(21),
                                         values(22), values(23), values(24), values(25), values(26), values(27), values(28), values(29), values(30), values(31), values(32), values(33), values(34), values(35), values(36), values(37), values(38), values(39), values(40), values(41), values(42), values(43))
                    'tạo móng B đơn
                    cls_mongDonNew.VeMongMB_Open(pt.X, pt.Y - 2 * values(4), values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7),
                                             values(8), values(9), values(10), values(11), values(12), values(13), values(14),
                                             values(15), values(16), values(17), values(18), values(19), values(20), values(21),
                                             values(22), values(23), values(24), values(25), values(26), values(27), values(28), values(29), values(30), values(31), values(32), values(33), values(34), values(35), values(36), values(37), values(38), values(39), values(40), values(41), values(42), values(43))

                    ''Tạo cốt thép móng đơn
                    Dim CK As Mat_Bang_Dam.CauKienInfor = cls_mongDonNew.ThongKeThep_Open(pt.X, pt.Y, values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7),
                                             values(8), values(9), values(10), values(11), values(12), values(13), values(14),
                                             values(15), values(16), values(17), values(18), values(19), values(20), values(21),
                                             values(22), values(23), values(24), values(25), values(26), values(27), values(28), values(29), values(30), values(31), values(32), values(33), values(34), values(35), values(36), values(37), values(38), values(39), values(40), values(41), values(42), values(43))

                    CauKienList.Add(CK)

                    Mat_Bang_Dam.TongHopBlockSteels.DrawTable(CauKienList)
                End Using

            Next
            Me.Close()
        Else
            Me.Show()
        End If
    End Sub

    Private Sub tsb_link_video_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_link_video.Click
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VMD)
    End Sub
    '-------------------------
    Private Sub tsb_cad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_cad.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub
    '-------------------------
    Private Sub btn_3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_3D.Click
        ' Closed first so the queued command runs with the form gone.
        Me.Close()
        EDs.RunCmdAsync(Nothing, "_VekMove ")

    End Sub
    '-------------------------
    Private Sub btn_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_view.Click
        Me.Close()
        Dim ed As Editor = Curs.Editor
        ' The pickfirst set is used when there is one. Otherwise the 3D solids and lines tagged
        ' with the two footing XData names are gathered.
        Dim psr As PromptSelectionResult = ed.SelectImplied()

        Dim listSlagObjectsAll As New List(Of ObjectId)
        Dim listSlagObjectsName As New List(Of ObjectId)

        If psr.Status = PromptStatus.OK Then
            listSlagObjectsAll = psr.Value.GetObjectIds.ToList
        Else
            listSlagObjectsName = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongDonInfor.3DSOLID,MIVELIA.MBD.MongDonInfor.3DLINE")
            If listSlagObjectsName.Any Then
                ' Made the implied selection so that "_p" (previous) in the zoom of the queued
                ' command finds them.
                Mat_Bang_Dam.ObjectIdExtensions.SetImpiled(listSlagObjectsName)
            End If

        End If


        ' Trailing spaces act as Enter to finish each prompt.
        EDs.RunCmdAsync(Nothing, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
    End Sub
    '-------------------------
    Private Sub btn_top_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_top.Click
        Me.Close()
        EDs.RunCmdAsync(Nothing, "_-view _TOP _vscurrent _2d ")
    End Sub
    '-------------------------
    Private Sub btn_del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_del.Click
        Me.Close()
        Mat_Bang_Dam.MyCommands.Del3d_Mong_don_Solid()
    End Sub
    '--------------------------------
    Public Sub HamLuong()
        ' All text is parsed before any label is set, so text CDbl cannot read leaves every label
        ' showing the previous result.
        Try
            Dim x As Double = CDbl(txt_Xcot.Text)
            Dim y As Double = CDbl(txt_Ycot.Text)

            Dim sothepngang As Double
            Dim sothepdoc As Double
            Dim dtheptron As Double = CDbl(txt_DK_Thep.Text)
            sothepngang = CDbl(txt_SL_Thep_Cx.Text)
            sothepdoc = CDbl(txt_SL_Thep_Cy.Text)
            ' The count is the sum of the bars along X and along Y.
            lbl_SL.Text = "- Đang sử dụng: " & (sothepngang + sothepdoc) & " thanh đường kính D" & dtheptron
            ' Bar diameter is in mm and is divided by 10 to give cm², e.g. 8 bars of D20: π·2²/4·8
            ' = 25.13 cm².
            Dim dientithep As Decimal = Math.Round(Math.PI * (dtheptron / 10 * (dtheptron / 10)) / 4 * (sothepngang + sothepdoc), 2)
            lbl_dientich.Text = "- Tổng diện tích cốt thép là: " & dientithep & " cm2"
            ' Column sides are in mm, so cm² / mm² × 10000 gives percent, e.g. 25.13 / (400·400) ×
            ' 10000 = 1.57 %.
            lbl_hamluong.Text = "- Hàm lượng cốt thép là : " & Math.Round(Math.PI * (dtheptron / 10 * (dtheptron / 10)) / 4 * (sothepngang + sothepdoc) / (x * y) * 10000, 2) & " %"


        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------
    '--------------------------------
    Public Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double) ' d là khoảng cách mũi tên
        Dim i As Integer

        Dim y As Double = p1.Y ' lưu y là biến phụ
        Dim x2 As Double = p2.Y
        Dim e As Double = d
        ' d must be nonzero. Each dash is d long and starts 10 px further down per step (10·i),
        ' leaving 10-px gaps. The loop count comes from the p1.Y to p2.Y range and d.
        For y = p1.Y To x2 Step e
            g.DrawLine(Pens.White, p1.X, CInt(y + 10 * i), p2.X, CInt(y + d + 10 * i))
            If y < p2.Y - d * 7 Then
                g.DrawLine(Pens.White, p1.X, CInt(y + d + 10 * i) + 4, p2.X, CInt(y + d + 10 * i) + 6) 'giá trị 7 là xấp xĩ độ dài mũi tên
            End If
            i += 1
        Next
    End Sub
    '------------------------------------------------
    ' Xử lý sự kiện khi chuột di chuyển trên picture2
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles md_dung_tam.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Vẽ chữ thập xoa
            DrawCrosshair(e.Location)
        Else
            ' Xóa chữ thập xoa khi không còn nhấn nút chuột trái
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub
    '------------------------------------------------
    ' Phương thức vẽ chữ thập xoa
    Private Sub DrawCrosshair(ByVal location As Point)
        ' Draws straight to the screen and not into the image, so the next Paint wipes it.
        Using g As Graphics = md_dung_tam.CreateGraphics()
            ' Xóa màn hình trước khi vẽ
            g.Clear(Color.White) ' Hoặc có thể sử dụng màu nền của picture box

            ' Vẽ chữ thập xoa
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y) ' Vẽ đường ngang
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20) ' Vẽ đường dọc
        End Using
    End Sub
    '------------------------------------------------
    ' Phương thức cập nhật vị trí của chữ thập xoa
    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        If md_dung_tam.ClientRectangle.Contains(location) Then
            md_dung_tam.Cursor = Cursors.Cross ' Đặt con trỏ chuột thành dạng chữ thập xoa
            ' Paint runs later from the message queue, so lastMousePosition is already set when
            ' the white cross is drawn.
            md_dung_tam.Invalidate() ' Gọi Paint để vẽ lại chữ thập xoa
            lastMousePosition = location ' Lưu vị trí mới của chuột
        Else
            md_dung_tam.Cursor = Cursors.Default ' Đặt lại con trỏ chuột thành mặc định
        End If
    End Sub
    '------------------------------------------------
    ' Xử lý sự kiện vẽ chữ thập xoa trên PictureBox
    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles md_dung_tam.Paint
        ' Vẽ chữ thập xoa nếu có vị trí chuột mới
        If Not lastMousePosition = Nothing Then
            ' A Point compared with Nothing equals (0,0), so a cursor at exactly the top-left
            ' corner draws no cross.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y) ' Vẽ đường ngang
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000) ' Vẽ đường dọc
        End If
    End Sub
    '------------------------------------------------
    Public Sub newbitmap(ByVal pic As PictureBox)
        Try
            Dim bmp As New Bitmap(pic.Width, pic.Height)
            ' g is kept as a field so Velop and Drawdashdotline draw into this same bitmap
            ' afterward.
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bmp)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim p(7) As Point
            ' x and y are the corner radii inside a 5-px margin, e.g. width 200 and x = 10 put the
            ' top edge from 15 to 185.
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

            ' The arc box is 2x by 2y so the arc meets the straight edges drawn above.
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)

            Dim oldImage As Image = pic.Image
            pic.Image = bmp
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch
        End Try
    End Sub
    '-----------------------------
    Public Sub Velop(ByVal n As Integer, ByVal y As Integer, c1 As Color, c2 As Color)  ' n là số chiệu 
        ' Zero or negative counts draw nothing, and a single bar is centred, since n − 1 would be
        ' zero below.
        If n <= 0 Then
        ElseIf n > 1 Then
            ' m is the gap between circles, with 10 px kept at each side, e.g. width 220, rr 5, n
            ' 4: (220 − 20 − 40) / 3 = 53.3, so the last circle ends at 210.
            Dim m As Double = (Pic1.Width - 20 - 2 * rr * n) / (n - 1)
            For i As Integer = 0 To n - 1
                Using ena As New SolidBrush(c1), pn As New Pen(c2)
                    g.FillEllipse(ena, New Rectangle(10 + i * (m + 2 * rr), y, 2 * rr, 2 * rr))
                    g.DrawEllipse(pn, New Rectangle(10 + i * (m + 2 * rr), y, 2 * rr, 2 * rr))
                End Using
            Next
        Else
            ' y is the top of the circle, not its centre.
            Using ena As New SolidBrush(c1), pn As New Pen(c2)
                g.FillEllipse(ena, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
                g.DrawEllipse(pn, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
            End Using
        End If
    End Sub
    '------------------------------------------
End Class
