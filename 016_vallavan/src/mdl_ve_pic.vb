Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports vallavan.sxBasic

Module mdl_ve_pic
    ''' <summary>
    ''' Multiplies the fitted scale in both previews; 1 fits the grid to the box.
    ''' </summary>
    Public zoomFactor As Double = 1
    Public m_D As New Point

    ''' <summary>
    ''' Replaces the shared bmp and g and assigns the image before drawing, so later drawing through
    ''' g shows in this picture box.
    ''' </summary>
    Public Sub newbtimap(pic As System.Windows.Forms.PictureBox)
        If g IsNot Nothing Then g.Dispose()
        Dim oldImage As Drawing.Image = pic.Image
        bmp = New Drawing.Bitmap(pic.Width, pic.Height)
        g = Drawing.Graphics.FromImage(bmp)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        pic.Image = bmp
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub
    ''' <summary>
    ''' Set by the elevation drawing on each call and shared at module level.
    ''' </summary>
    Private Leftalg As Integer = 0
    Private Topalg As Integer = 0
    ''' <summary>
    ''' Equal values return y.
    ''' </summary>
    Private Function Max(x As Double, y As Double) As Double
        If (x <= y) Then
            Return y
        Else
            Return x
        End If
    End Function

    Private bmp As Bitmap
    Private g As Graphics
    Private u As Double
    Public kkkkk As Integer

    Private n As Integer
    ''' <summary>
    ''' mox and moy are added to every drawn coordinate, shifting the whole drawing without changing
    ''' the scale.
    ''' </summary>
    Public mox, moy, moxo, moyo As Integer
    Public mov As Boolean
    ''' <summary>
    ''' Returns Nothing, not an empty list, when the 3D window or palette is missing or the palette
    ''' is hidden; callers must check for that.
    ''' </summary>
    Public Function Lay_Danh_sach_Tang(Optional vetang1 As Boolean = False,
    Optional laytatca As Boolean = False) As List(Of Story)
        Dim ds As New List(Of Story)
        If Not IsNN(MyCommands3d._Tao3DWPF) Then Return Nothing
        If Not IsNN(MyCommands3d._myTao3DPaletteSet) Then Return Nothing
        If Not MyCommands3d._myTao3DPaletteSet.Visible Then Return Nothing

        Dim lstDanhSachTang As List(Of TangItem) = MyCommands3d._Tao3DWPF.LayDanhSachTang(vetang1, laytatca)
        Dim its As Story
        If lstDanhSachTang.Count > 0 Then
            For Each itm In lstDanhSachTang
                its = New Story()
                its.Name = itm.STT
                ' Height and Level are parsed with 0 passed as the fallback value.
                its.Height = mdl_MatBangLuoi.ToDouble(itm.HTang, 0)
                its.Level = mdl_MatBangLuoi.ToDouble(itm.CaoDo, 0)
                ds.Add(its)
            Next
        End If

        Return ds
    End Function
    ''' <summary>
    ''' Draws with its own local bitmap and graphics, not the shared ones, and only assigns the
    ''' image after all drawing succeeds. It also sets the shared scale u.
    ''' </summary>
    Public Sub Ve_hinh_truc_XY(PictureBox1 As PictureBox, Liv_X As ListView, Liv_Y As ListView)
        Try
            ' Tạo Bitmap và Graphics
            Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)

            ' Vẽ nền đen
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox1.Width, PictureBox1.Height)

            Dim pading As Integer = 50
            Dim Width As Integer
            Width = PictureBox1.Width - pading * 2
            Dim height1 As Integer
            height1 = PictureBox1.Height - pading * 2

            ' Lấy giá trị lớn nhất của hệ trục X, Y
            Dim x1 As Double
            Dim y1 As Double
            Try
                ' Subitem 2 is read as the cumulative coordinate, so the last row gives the full
                ' extent; an empty list or unparsable text falls back to 3000.
                x1 = Convert.ToDouble(Liv_X.Items.Item(Liv_X.Items.Count - 1).SubItems(2).Text)
            Catch
                x1 = 3000
            End Try
            Try
                y1 = Convert.ToDouble(Liv_Y.Items.Item(Liv_Y.Items.Count - 1).SubItems(2).Text)
            Catch
                y1 = 3000
            End Try

            ' Tỷ lệ khối so với trục X, Y 
            If x1 = 0 AndAlso y1 = 0 Then u = 0 Else u = Math.Min(Width / x1, height1 / y1) * zoomFactor
            Dim w1 As Integer = Convert.ToInt32(x1 * u)
            Dim h1 As Integer = Convert.ToInt32(y1 * u)

            Dim w2 As Integer = PictureBox1.Width
            Dim h2 As Integer = PictureBox1.Height

            Dim x0, y0 As Integer
            ' Centres the block in the full picture; padding only limits the scale. Example above:
            ' x0 = (500-400)\2 = 50, y0 = (400-150)\2 = 125.
            x0 = (w2 - w1) \ 2
            y0 = (h2 - h1) \ 2

            ' Vẽ hình chữ nhật
            g.DrawRectangle(Pens.YellowGreen, x0 + mox, y0 + moy, w1, h1)

            ' Vẽ hệ trục X, Y
            Dim penMui = New Pen(Color.CadetBlue, 1)
            Dim pen2 As New Pen(Color.YellowGreen, 2)
            penMui.EndCap = LineCap.ArrowAnchor


            For i = 0 To Liv_X.Items.Count - 1
                Dim x As Integer
                x = x0 + Convert.ToInt32(Convert.ToDouble(Liv_X.Items(i).SubItems(2).Text) * u)
                g.DrawLine(Pens.CadetBlue, x + mox, PictureBox1.Height - y0 + moy, x + mox, PictureBox1.Height - y0 + 50 + moy)
                g.DrawLine(pen2, x + mox, y0 + moy, x + mox, PictureBox1.Height - y0 + moy)

                If (i < Liv_X.Items.Count - 1) Then
                    ' The two arrow lines run in opposite directions, so the anchor end caps put
                    ' an arrowhead at both ends of the spacing line.
                    g.DrawLine(penMui, CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, PictureBox1.Height - y0 + 40 + moy,
                               CInt(x0 + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u) + mox, PictureBox1.Height - y0 + 40 + moy)
                    g.DrawLine(penMui, CInt(x0 + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u) + mox, PictureBox1.Height - y0 + 40 + moy,
                               CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) + mox, PictureBox1.Height - y0 + 40 + moy)
                    ' The two -5 terms cancel; the spacing text from subitem 1 of the next row is
                    ' centred between the two axes, 14 px above the arrow line.
                    g.DrawString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan,
            CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u) +
            (CInt(x0 + CDbl(Liv_X.Items(i + 1).SubItems(2).Text) * u - 5) - CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - 5) - g.MeasureString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font).Width) / 2 + mox, PictureBox1.Height - y0 + 40 - 14 + moy)
                End If

                Dim w As Integer = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Width
                Dim h As Integer = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Height
                ' Bubble diameter is the larger text side plus 4 so the label fits; it starts 53
                ' px below the block, just past the 50 px extension line.
                g.DrawEllipse(Pens.YellowGreen, CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - (Math.Max(w, h) + 4) / 2) + mox,
                              PictureBox1.Height - y0 + 53 + moy, Math.Max(w, h) + 4, Math.Max(w, h) + 4)

                g.DrawString(Liv_X.Items(i).Text, Liv_X.Font, Brushes.Cyan, CInt(x0 + CDbl(Liv_X.Items(i).SubItems(2).Text) * u - w / 2) + mox,
                     PictureBox1.Height - y0 + 53 + (Math.Max(w, h) + 4 - h) \ 2 + moy)
            Next

            For i = 0 To Liv_Y.Items.Count - 1
                Dim x As Integer
                ' Holds a vertical pixel position despite its name; model Y grows upward, so it is
                ' subtracted from the bottom edge Height - y0.
                x = PictureBox1.Height - y0 - Convert.ToInt32(Convert.ToDouble(Liv_Y.Items(i).SubItems(2).Text) * u)
                g.DrawLine(Pens.CadetBlue, x0 - 50 + mox, x + moy, x0 + mox, x + moy)
                ' Right end mirrors the left margin, so the line spans exactly the centred block.
                g.DrawLine(pen2, x0 + mox, x + moy, PictureBox1.Width - x0 + mox, x + moy)

                If i < Liv_Y.Items.Count - 1 Then
                    g.DrawLine(penMui, x0 - 40 + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy,
                               x0 - 40 + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) + moy)
                    g.DrawLine(penMui, x0 - 40 + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) + moy,
                               x0 - 40 + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy)

                    ' Tính toán offset cho chuỗi để tránh chồng chéo
                    Dim strChu As String = Liv_Y.Items(i + 1).SubItems(1).Text
                    ' Y spacing labels are measured and drawn with the X list's font.
                    Dim stringWidth As Single = g.MeasureString(strChu, Liv_X.Font).Width
                    Dim stringHeight As Single = g.MeasureString(strChu, Liv_X.Font).Height

                    Dim yStart As Integer = CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u) + moy
                    Dim yEnd As Integer = CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i + 1).SubItems(2).Text) * u) + moy
                    Dim yCenter As Integer = (yStart + yEnd) \ 2

                    Dim xPosition As Integer = x0 - 40 + mox

                    ' Lưu trạng thái đồ họa trước khi xoay
                    Dim state As Drawing2D.GraphicsState = g.Save()

                    ' Xoay và vẽ chuỗi bên cạnh đường kẻ
                    g.TranslateTransform(xPosition - stringHeight / 2 - 2, yCenter)
                    g.RotateTransform(-90)
                    g.DrawString(strChu, Liv_X.Font, Brushes.Cyan, -stringWidth / 2, -stringHeight / 2)

                    ' Khôi phục trạng thái đồ họa
                    g.Restore(state)
                End If
                Dim w As Integer = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Width
                Dim h As Integer = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Height
                g.DrawEllipse(Pens.YellowGreen, x0 - 50 - 3 - (Math.Max(w, h) + 4) + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u - (Math.Max(w, h) + 4) / 2) + moy,
                              Math.Max(w, h) + 4, Math.Max(w, h) + 4)
                ' Y bubbles show a label generated from the row index, while the bubble size above
                ' is measured from the row's own text.
                Dim abc As String = ToABCD(i, True)
                g.DrawString(abc, Liv_Y.Font, Brushes.Cyan, x0 - 50 - 3 - (Math.Max(w, h) + 4) + (Math.Max(w, h) + 4 - w) \ 2 + mox, CInt(PictureBox1.Height - y0 - CDbl(Liv_Y.Items(i).SubItems(2).Text) * u - (Math.Max(w, h) + 4) / 2) + ((Math.Max(w, h) + 4 - h) \ 2 + moy))
            Next


            ' Hiển thị hình ảnh trên PictureBox
            Dim oldImage As Image = PictureBox1.Image
            PictureBox1.Image = bmp
            If oldImage IsNot Nothing Then oldImage.Dispose()
            penMui.Dispose() : pen2.Dispose() : g.Dispose()
        Catch ex As Exception
            ' On failure the picture keeps its previous image.
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' IsXH picks the X list or the Y list as the horizontal axis; Liv_H subitem 2 holds cumulative
    ''' levels.
    ''' </summary>
    Public Sub Ve_hinh_cao_Z(PictureBox2 As PictureBox, Liv_X As ListView, Liv_Y As ListView, Liv_H As ListView, IsXH As Boolean)
        ' Errors are swallowed, so a bad value leaves a partly drawn image already on the picture
        ' box.
        Try

            Dim ContainerListView As ListView = If(IsXH, Liv_X, Liv_Y)

            newbtimap(PictureBox2)
            ' Vẽ nền đen
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox2.Width, PictureBox2.Height)

            ' Lấy giá trị lớn nhất của hệ trục X, Z (Chiều dài và chiều cao)
            Dim x1 As Double = 3000
            Dim x2 As Double = 3000

            If ContainerListView.Items.Count > 0 Then
                ' Nếu danh sách trục có item thì lấy giá trị từ danh sách trục
                x1 = CDbl(ContainerListView.Items(ContainerListView.Items.Count - 1).SubItems(2).Text)
            End If

            If Liv_H.Items.Count > 0 Then
                ' Nếu Liv_H có item thì lấy giá trị từ Liv_H
                x2 = CDbl(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text)
            End If

            ' Tỷ lệ khối so với PictureBox, độ dài/cao lấy max(x1,x2), để chiều dài chiều cao tỉ lệ đều
            If Math.Max(x1, x2) = 0 Then u = 0 Else u = kkkkk / Math.Max(x1, x2) * zoomFactor
            ' Độ dài và độ cao của khối
            Dim w1 As Integer = CInt(x1 * u)
            Dim h1 As Integer = CInt(x2 * u)

            ' Kích thước PictureBox
            Dim w2 As Integer = PictureBox2.Width
            Dim h2 As Integer = PictureBox2.Height

            ' Vị trí bắt đầu để vẽ hình chữ nhật (khối)
            ' X0 là vị trí bắt đầu của trục X (chiều dài)
            Leftalg = (w2 - w1) / 2
            ' Y0 là vị trí bắt đầu của trục Z (chiều cao)
            Topalg = (h2 - h1) / 2

            ' Bắt đầu vẽ hộp hiển thị khối 
            Using Pen1 = New Pen(Color.YellowGreen, 1)
                ' Vẽ hình chữ nhật thể hiện khối (tỷ lệ theo X và Z)
                g.DrawRectangle(Pen1, Leftalg + mox, Topalg + moy, w1, h1)
            End Using

            ' Kết thúc vẽ khối
            Using Pen2 = New Pen(Color.CadetBlue, 1), Pen2W2 = New Pen(Color.YellowGreen, 2), Pen2A = New Pen(Color.CadetBlue, 1), Pen2AA = New Pen(Color.YellowGreen, 1)
                Pen2A.EndCap = LineCap.ArrowAnchor

                ' Đáy của khối trên PictureBox
                Dim yDay As Integer = PictureBox2.Height - Topalg

                ' Vẽ hệ trục X và Z và các chú thích
                For i = 0 To ContainerListView.Items.Count - 1
                    ' Tính toán vị trí X trên hệ tọa độ (trục ngang)
                    Dim x As Integer = CInt(Leftalg + CDbl(ContainerListView.Items(i).SubItems(2).Text) * u) + mox

                    ' Tính toán vị trí Y ban đầu trên hệ tọa độ (trục dọc)
                    Dim y As Integer = (Topalg + moy)

                    ' Y1 là giá thấp nhất trên PictureBox (hệ trục Z)
                    Dim y1 As Integer = yDay + moy

                    ' Vẽ đường thẳng đứng đại diện cho trục (vẽ từ Y1 tới y1 + 50)
                    g.DrawLine(Pen2, x, y1, x, y1 + 50)
                    ' Vẽ đường dọc cho biểu tượng
                    g.DrawLine(Pen2W2, x, y, x, y1)

                    ' Vẽ thông tin chú thích và khoảng cách giữa các điểm
                    If i < ContainerListView.Items.Count - 1 Then
                        ' Vẽ đường ngang giữa các điểm nếu có điểm tiếp theo (i + 1)

                        ' Tính toán vị trí giữa hai điểm i và i+1 cho đường thẳng ngang
                        Dim x2item As Integer = CInt(Leftalg + CDbl(ContainerListView.Items(i + 1).SubItems(2).Text) * u) + mox
                        Dim yline As Integer = y1 + 40

                        ' Vẽ hai đường ngang nối giữa các điểm
                        g.DrawLine(Pen2A, x, yline, x2item, yline)
                        g.DrawLine(Pen2A, x2item, yline, x, yline)

                        ' Vẽ chú thích cho khoảng cách giữa hai điểm (ví dụ: "1.5m")
                        Dim strChu As String = ContainerListView.Items(i + 1).SubItems(1).Text
                        Dim stringWidth As Single = g.MeasureString(strChu, ContainerListView.Font).Width

                        g.DrawString(strChu, ContainerListView.Font, Brushes.Cyan, x + ((x2item - x - stringWidth) / 2),
                                 yline - 14)
                    End If
                    ' Tính toán kích thước và vẽ biểu tượng ellipse ở giao điểm
                    Dim ellipseWidth As Integer = g.MeasureString(ContainerListView.Items(i).Text, ContainerListView.Font).Width
                    Dim ellipseHeight As Integer = g.MeasureString(ContainerListView.Items(i).Text, ContainerListView.Font).Height
                    Dim ellipseMaxsize As Integer = Math.Max(ellipseWidth, ellipseHeight) + 4

                    ' Vẽ biểu tượng hình ellipse tại giao điểm
                    g.DrawEllipse(Pen2AA, x - ellipseMaxsize \ 2, y1 + 53, ellipseMaxsize, ellipseMaxsize)

                    ' Vẽ số thứ tự hoặc nhãn lên biểu tượng ellipse
                    g.DrawString(ContainerListView.Items(i).Text, ContainerListView.Font, Brushes.Cyan,
                             x - (ellipseWidth \ 2), y1 + 53 + ((ellipseMaxsize) - ellipseHeight) \ 2)
                Next


                Dim sf As New Drawing.StringFormat
                sf.FormatFlags = StringFormatFlags.DirectionVertical

                For i = 0 To Liv_H.Items.Count - 1
                    Dim y As Integer
                    y = CInt(yDay - CDbl(Liv_H.Items(i).SubItems(2).Text) * u) + moy
                    Dim xL As Integer
                    xL = Leftalg + mox
                    Dim xR As Integer
                    xR = PictureBox2.Width - Leftalg + mox

                    g.DrawLine(Pen2, xL - 50, y, xL, y)
                    g.DrawLine(Pen2W2, xL, y, xR, y)

                    If i < Liv_H.Items.Count - 1 Then
                        Dim y2 As Integer
                        y2 = CInt(yDay - CDbl(Liv_H.Items(i + 1).SubItems(2).Text) * u) + moy
                        ' The level dimension line runs 40 px left of the box, inside the 50 px
                        ' level ticks.
                        Dim x As Integer = xL - 40
                        Dim y_mid As Integer = (y + y2) \ 2

                        g.DrawLine(Pen2, xL, y, x - 3, y)
                        g.DrawLine(Pen2, xL, y2, x - 3, y2)
                        Using Pen3 = New Pen(Color.CadetBlue, 1), Pen4 = New Pen(Color.CadetBlue, 1)
                            Pen3.EndCap = LineCap.ArrowAnchor
                            Pen4.EndCap = LineCap.ArrowAnchor

                            ' Both arrows start at the midpoint and point outward, one to each
                            ' level.
                            g.DrawLine(Pen3, x, y_mid, x, y)
                            g.DrawLine(Pen4, x, y_mid, x, y2)
                        End Using


                        ' Ghi số liệu vào ngang, căn chỉnh giữa
                        Dim strChu As String = Liv_H.Items(i + 1).SubItems(1).Text
                        Dim stringWidth As Single = g.MeasureString(strChu, ContainerListView.Font).Width
                        Dim stringHeight As Single = g.MeasureString(strChu, ContainerListView.Font).Height

                        Dim stateV As Drawing2D.GraphicsState = g.Save()

                        g.TranslateTransform(x - stringHeight - 2 + stringHeight / 2, y_mid)
                        g.RotateTransform(-90)
                        g.DrawString(strChu, ContainerListView.Font, Brushes.Cyan, -stringWidth / 2, -stringHeight / 2) ' đặt chữ ở vị trí x và y_mid

                        g.Restore(stateV)

                        ' Ghi số tầng vào ngang
                        Dim strtang As String = "Tầng " & (i + 1).ToString
                        Dim zTang = (y + y2) \ 2
                        Dim sizestr = g.MeasureString(strtang, ContainerListView.Font)
                        g.DrawString(strtang, ContainerListView.Font, Brushes.Cyan, xR + 10, zTang - sizestr.Height / 2)

                    End If
                Next

                sf.Dispose()
            End Using

        Catch ex As Exception
            ' Bỏ qua lỗi khi không thể thực hiện chức năng phương thức
        End Try

    End Sub


End Module

''' <summary>
''' Filled from the 3D palette rows. Plan is never set there.
''' </summary>
Public Class Story

    Public Property Name As String
    Public Property Level As Double
    Public Property Height As Double
    Public Property Plan As Mat_Bang_Dam.Plan
End Class
