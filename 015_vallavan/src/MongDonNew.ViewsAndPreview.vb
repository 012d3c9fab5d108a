' Imports a "$"-separated text file to draw footing views and a steel table into the active
' AutoCAD drawing, runs view, 3D and delete commands from the toolbar buttons, computes a
' reinforcement ratio from the text boxes, and draws preview graphics on the form. The preview
' helpers Velop, Velop_Vertical and Drawdashdotline all draw through the shared g field, so
' newbitmap must run first to create it. The md_dung_tam crosshair works in two steps: MouseMove
' stores the point in lastMousePosition and invalidates the box, and the Paint handler then draws
' the lines at that point.
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

#Region "Khai báo BienSo"
    ''' <summary>
    ''' Graphics over the off-screen bitmap that newbitmap builds; it stays Nothing until newbitmap
    ''' runs, so the drawing helpers would raise NullReferenceException if called first.
    ''' </summary>
    Dim g As Graphics
#End Region
#Region "Khai báo sự kiện"
    ''' <summary>
    ''' Handles the TS_OpenAI click: each valid line of the chosen file produces its own
    ''' insertion-point prompt, three drawn views and one steel table.
    ''' </summary>
    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs) Handles TS_OpenAI.Click
        ' Ẩn form trước khi mở hộp thoại chọn file dữ liệu
        Me.Hide()

        ' Khởi tạo OpenFileDialog để chọn file dữ liệu
        Dim openFd As New OpenFileDialog

        ' Any file extension is accepted and only one file can be chosen; its content is read
        ' purely as text lines.
        openFd.Filter = "All files (*.*)|*.*"
        openFd.Multiselect = False

        ' Nếu file bị null thì thoát,ngược lại thì đọc dữ liệu
        If openFd.ShowDialog <> DialogResult.OK Then
            Me.Show()
            Exit Sub
        End If
        Dim savePath As String = openFd.FileName

        Dim DuLieu() As String
        Dim allData As String()
        Dim file_name = savePath
        allData = File.ReadAllLines(file_name)

        ' A file with three valid lines asks for a point three times and draws three independent
        ' sets at the picked points.
        For Each tp1 In allData
            ' Mỗi thành phần nec gồm nhiều giá trị được ngăn cách nhau bởi ký tự $
            DuLieu = tp1.Split(New String() {"$"}, StringSplitOptions.None)
            ' This check runs before the document lock and the point prompt, so a short line never
            ' prompts the user.
            If DuLieu.Length < 44 Then Continue For
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using doc.LockDocument()
                ' A new list is created for each record, so every DrawTable call receives exactly
                ' one entry.
                Dim D As New List(Of Mat_Bang_Dam.CauKienInfor)

                ' Xác định lại điểm chèn với dữ liệu CAD
                ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng...")
                ' A cancelled pick shows the form again and leaves the whole handler, so the
                ' remaining lines are skipped and Me.Close is not reached.
                If SYS_GET_OUT2 Then Me.Show() : Exit Sub

                ' Each line must split into at least 44 "$" fields. A shorter line is skipped.
                cls_mongDonNew.VeMongMD_Open(pt.X, pt.Y, DuLieu(0), DuLieu(1), DuLieu(2), DuLieu(3), DuLieu(4), DuLieu(5), DuLieu(6), DuLieu(7), DuLieu(8), DuLieu(9), DuLieu(10), DuLieu(11), DuLieu(12), DuLieu(13), DuLieu(14), DuLieu(15), DuLieu(16), DuLieu(17), DuLieu(18), DuLieu(19), DuLieu(20), DuLieu(21), DuLieu(22), DuLieu(23), DuLieu(24), DuLieu(25), DuLieu(26), DuLieu(27), DuLieu(28), DuLieu(29), DuLieu(30), DuLieu(31), DuLieu(32), DuLieu(33), DuLieu(34), DuLieu(35), DuLieu(36), DuLieu(37), DuLieu(38), DuLieu(39), DuLieu(40), DuLieu(41), DuLieu(42), DuLieu(43))
                ' Field 3 is text, and VB converts it to Double in the product; with pt.X = 1000
                ' and field 3 = "1500", this view starts at X = 4000. Non-numeric text raises
                ' InvalidCastException here.
                cls_mongDonNew.VeMongMC_Open(pt.X + 2 * DuLieu(3), pt.Y, DuLieu(0), DuLieu(1), DuLieu(2), DuLieu(3), DuLieu(4), DuLieu(5), DuLieu(6), DuLieu(7), DuLieu(8), DuLieu(9), DuLieu(10), DuLieu(11), DuLieu(12), DuLieu(13), DuLieu(14), DuLieu(15), DuLieu(16), DuLieu(17), DuLieu(18), DuLieu(19), DuLieu(20), DuLieu(21), DuLieu(22), DuLieu(23), DuLieu(24), DuLieu(25), DuLieu(26), DuLieu(27), DuLieu(28), DuLieu(29), DuLieu(30), DuLieu(31), DuLieu(32), DuLieu(33), DuLieu(34), DuLieu(35), DuLieu(36), DuLieu(37), DuLieu(38), DuLieu(39), DuLieu(40), DuLieu(41), DuLieu(42), DuLieu(43))
                ' This view is shifted down by twice field 4: pt.Y = 0 with field 4 = "1200"
                ' places it at Y = -2400.
                cls_mongDonNew.VeMongMB_Open(pt.X, pt.Y - 2 * DuLieu(4), DuLieu(0), DuLieu(1), DuLieu(2), DuLieu(3), DuLieu(4), DuLieu(5), DuLieu(6), DuLieu(7), DuLieu(8), DuLieu(9), DuLieu(10), DuLieu(11), DuLieu(12), DuLieu(13), DuLieu(14), DuLieu(15), DuLieu(16), DuLieu(17), DuLieu(18), DuLieu(19), DuLieu(20), DuLieu(21), DuLieu(22), DuLieu(23), DuLieu(24), DuLieu(25), DuLieu(26), DuLieu(27), DuLieu(28), DuLieu(29), DuLieu(30), DuLieu(31), DuLieu(32), DuLieu(33), DuLieu(34), DuLieu(35), DuLieu(36), DuLieu(37), DuLieu(38), DuLieu(39), DuLieu(40), DuLieu(41), DuLieu(42), DuLieu(43))

                ' The steel schedule item returned for this record is what the table below is
                ' drawn from.
                Dim hh = cls_mongDonNew.ThongKeThep_Open(pt.X, pt.Y, DuLieu(0), DuLieu(1), DuLieu(2), DuLieu(3), DuLieu(4), DuLieu(5), DuLieu(6), DuLieu(7), DuLieu(8), DuLieu(9), DuLieu(10), DuLieu(11), DuLieu(12), DuLieu(13), DuLieu(14), DuLieu(15), DuLieu(16), DuLieu(17), DuLieu(18), DuLieu(19), DuLieu(20), DuLieu(21), DuLieu(22), DuLieu(23), DuLieu(24), DuLieu(25), DuLieu(26), DuLieu(27), DuLieu(28), DuLieu(29), DuLieu(30), DuLieu(31), DuLieu(32), DuLieu(33), DuLieu(34), DuLieu(35), DuLieu(36), DuLieu(37), DuLieu(38), DuLieu(39), DuLieu(40), DuLieu(41), DuLieu(42), DuLieu(43))
                D.Add(hh)

                Mat_Bang_Dam.TongHopBlockSteels.DrawTable(D)
            End Using
        Next
        ' The form closes only after every line has been processed; a cancelled pick leaves
        ' earlier through Exit Sub.
        Me.Close()
        Exit Sub

    End Sub
    ''' <summary>
    ''' The link is marked visited before the browser opens.
    ''' </summary>
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        Me.tsb_link_video.LinkVisited = True
        OpenBrowser(link_VMD)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

    ''' <summary>
    ''' The form is closed before the command is queued; the trailing space ends the command string
    ''' like pressing Enter.
    ''' </summary>
    Private Sub btn_3D_Click(sender As Object, e As EventArgs) Handles btn_3D.Click
        Me.Close()
        EDs.RunCmdAsync(Nothing, "_VekMove ")
    End Sub

    ''' <summary>
    ''' Uses the pre-selected objects when there are any; otherwise it finds the footing entities
    ''' and makes them the implied selection before queueing the isometric view.
    ''' </summary>
    Private Sub btn_view_Click(sender As Object, e As EventArgs) Handles btn_view.Click
        Me.Close()
        Dim ed As Editor = Curs.Editor

        Dim psr As PromptSelectionResult = ed.SelectImplied

        Dim ids As New List(Of ObjectId)

        Dim Entids As New List(Of ObjectId)
        If psr.Status = PromptStatus.OK Then
            ids = psr.Value.GetObjectIds.ToList
        Else
            ' In the filter, DXF group 0 matches 3DSOLID and any type ending in LINE, and -3 with
            ' 1001 keeps only entities that carry extended data under one of the two
            ' comma-separated application names.
            Entids = Mat_Bang_Dam.EDs.SelectAll(ed, New Object() {0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongDonInfor.3DSOLID,MIVELIA.MBD.MongDonInfor.3DLINE"})
            If Entids.Any Then
                ' The selection is set only when at least one entity matched, so an empty drawing
                ' leaves the current selection untouched.
                Mat_Bang_Dam.ObjectIdExtensions.SetImpiled(Entids)
            End If

        End If


        ' Switches to the SW isometric view and the current visual style, then zooms with the
        ' Object option using the previous selection.
        EDs.RunCmdAsync(Nothing, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
    End Sub

    ''' <summary>
    ''' Switches to the top view and sets the current visual style to 2D wireframe.
    ''' </summary>
    Private Sub btn_top_Click(sender As Object, e As EventArgs) Handles btn_top.Click
        Me.Close()
        EDs.RunCmdAsync(Nothing, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub btn_del_Click(sender As Object, e As EventArgs) Handles btn_del.Click
        Me.Close()
        Mat_Bang_Dam.MyCommands.Del3d_Mong_don_Solid()
    End Sub

    ''' <summary>
    ''' Reads the column sides and bar data through implicit string-to-Double conversion; any text
    ''' that fails to convert jumps to the Catch, and the labels keep their old text.
    ''' </summary>
    Public Sub HamLuong()
        Try
            Dim b As Double = txt_Xcot.Text
            Dim h As Double = txt_Ycot.Text

            Dim d As Double = txt_DK_Thep.Text
            Dim Slx As Double = txt_SL_Thep_Cx.Text
            Dim Sly As Double = txt_SL_Thep_Cy.Text

            lbl_SL.Text = "- Đang sử dụng: " & Slx + Sly & " thanh đường kính D" & d

            ' The bar diameter is divided by 10 before squaring, and the result is labelled cm2: d
            ' = 20 with 4 + 4 bars gives 3.1416 × 2 × 2 / 4 × 8 = 25.13.
            Dim dientich As Decimal = Round(Math.PI * (d / 10 * (d / 10)) / 4 * (Slx + Sly), 2)
            lbl_dientich.Text = "- Tổng diện tích cốt thép là: " & dientich & " cm2"

            ' Steel area divided by b*h, then multiplied by 10000, is shown as a percentage: 25.13
            ' / (400 × 400) × 10000 = 1.57 %.
            lbl_hamluong.Text = "- Hàm lượng cốt thép là : " & Round((Math.PI * (d / 10 * (d / 10)) / 4 * (Slx + Sly)) / (b * h) * 10000, 2) & " %"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws with the shared g, one step per d. Step i draws a segment from y + 10i to y + d + 10i,
    ''' then a short tick 4 to 6 px below its end. With d = 5 the steps cover 0→5 (tick 9→11) and
    ''' 15→20 (tick 24→26), so each step advances 15 px.
    ''' </summary>
    Public Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim i As Integer
        For y As Double = p1.Y To p2.Y Step d
            g.DrawLine(Pens.White, p1.X, CInt(y + 10 * i), p2.X, CInt(y + d + 10 * i))
            ' No tick is drawn once y comes within seven steps of p2.Y.
            If y < p2.Y - d * 7 Then
                g.DrawLine(Pens.White, p1.X, CInt(y + d + 10 * i) + 4, p2.X, CInt(y + d + 10 * i) + 6)
            End If
            i = i + 1


        Next
    End Sub
    ''' <summary>
    ''' Point.Empty means nothing has been recorded yet, so a real position at (0,0) also suppresses
    ''' the Paint crosshair.
    ''' </summary>
    Dim lastMousePosition As Point
    ''' <summary>
    ''' While the left button is held, a small crosshair is drawn directly; otherwise only the
    ''' stored position changes and Paint draws it.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles md_dung_tam.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Draws on a temporary Graphics that is discarded, so the next Paint of the box repaints over
    ''' this crosshair.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = md_dung_tam.CreateGraphics()
            g.Clear(Color.White)

            ' Vẽ đường ngang
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)

            ' Vẽ đường dọc
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' e.Location is relative to the control, which is why ClientRectangle is used for the
        ' test.
        If md_dung_tam.ClientRectangle.Contains(location) Then
            ' Hiển thị con trỏ ngắm trong PictureBox
            md_dung_tam.Cursor = Cursors.Cross

            ' Cập nhật vị trí con trỏ ngắm
            md_dung_tam.Invalidate() ' Yêu cầu vẽ lại PictureBox

            ' Lưu vị trí chuột hiện tại
            lastMousePosition = location
        Else
            md_dung_tam.Cursor = Cursors.Default ' Ẩn con trỏ ngắm
        End If
    End Sub

    ''' <summary>
    ''' Lines extend 2000 px each way from the stored point so they cross the whole box.
    ''' </summary>
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles md_dung_tam.Paint
        If lastMousePosition <> Point.Empty Then
            ' Vẽ đường ngang
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)

            ' Vẽ đường dọc
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub


    ''' <summary>
    ''' The new bitmap is created before the old g is disposed, so when the size is zero and the
    ''' constructor throws, g and the current image are left as they were.
    ''' </summary>
    Public Sub newbitmap(ByVal pic As PictureBox)
        Try
            Dim bm As Bitmap = New Bitmap(pic.Width, pic.Height)
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(bm)
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            ' The eight points are the ends of four straight edges, inset 5 px from the border and
            ' further by x or y from each corner.
            Dim A(7) As Point
            A(0) = New Point(x + 5, 5)
            A(1) = New Point(pic.Width - x - 5, 5)
            A(2) = New Point(pic.Width - 5, y + 5)
            A(3) = New Point(pic.Width - 5, pic.Height - y - 5)
            A(4) = New Point(pic.Width - x - 5, pic.Height - 5)
            A(5) = New Point(x + 5, pic.Height - 5)
            A(6) = New Point(5, pic.Height - y - 5)
            A(7) = New Point(5, y + 5)

            g.DrawLine(Pens.OrangeRed, A(0), A(1))
            g.DrawLine(Pens.OrangeRed, A(2), A(3))
            g.DrawLine(Pens.OrangeRed, A(4), A(5))
            g.DrawLine(Pens.OrangeRed, A(6), A(7))

            ' Each corner arc sits in a 2*x by 2*y box at the same 5 px inset, so every quarter
            ' arc meets the ends of the two adjacent edges; sweeps start at 180, -90, 0 and 90
            ' degrees, one for each corner.
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            ' The new image is assigned before the old one is disposed, so the PictureBox never
            ' holds a disposed image.
            Dim oldImage As Image = pic.Image
            pic.Image = bm
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Spreads n circles in a row at top y, so the first starts 10 px from the left edge and the
    ''' last ends 10 px from the right edge. With Width 220, n = 3 and rr = 5, dx = (220 - 20 - 30)
    ''' / 2 = 85, giving lefts at 10, 105 and 200. One circle is centred, and n ≤ 0 draws nothing.
    ''' </summary>
    Public Sub Velop(ByVal n As Integer, ByVal y As Integer, ByVal c1 As Color, ByVal c2 As Color)
        If n > 0 Then
            If n > 1 Then
                Dim dx As Double = (Pic1.Width - 20 - 2 * rr * n) / (n - 1)
                For i As Integer = 0 To n - 1
                    ' A brush and a pen are created for each circle and disposed by Using.
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(10 + i * (dx + 2 * rr), y, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(10 + i * (dx + 2 * rr), y, 2 * rr, 2 * rr))
                    End Using
                Next
            Else
                Using br As New SolidBrush(c1), pn As New Pen(c2)
                    g.FillEllipse(br, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
                    g.DrawEllipse(pn, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' When CheckBox1 is unchecked, circle centres are spaced evenly with an equal gap at each end:
    ''' height 220 with n = 3 gives dy = 50 and centres at 60, 110 and 160. When it is checked, the
    ''' circles run edge to edge, like Velop.
    ''' </summary>
    Public Sub Velop_Vertical(ByVal n As Integer, ByVal x As Integer, ByVal c1 As Color, ByVal c2 As Color)
        If Not CheckBox1.Checked Then
            If n > 0 Then
                If n > 1 Then
                    Dim dy As Double = (Pic1.Height - 20) / (n + 1)
                    For j = 1 To n
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            g.FillEllipse(br, New Rectangle(x, 10 + j * dy - rr, 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, 10 + j * dy - rr, 2 * rr, 2 * rr))
                        End Using
                    Next
                Else
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        Else
            If n > 0 Then
                If n > 1 Then
                    ' Height 220, n = 3 and rr = 5 give dy = 85, so the circle tops are at 10, 105
                    ' and 200, and the last circle ends 10 px from the bottom.
                    Dim dy As Double = (Pic1.Height - 20 - 2 * rr * n) / (n - 1)
                    For j As Integer = 0 To n - 1
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            g.FillEllipse(br, New Rectangle(x, 10 + j * (dy + 2 * rr), 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, 10 + j * (dy + 2 * rr), 2 * rr, 2 * rr))
                        End Using
                    Next
                Else
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        End If

    End Sub
#End Region
End Class
