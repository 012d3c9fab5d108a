' Puts strip-footing reinforcement into the AutoCAD drawing: span and intermediate-support bars
' from a list of support positions, plus top and bottom bars inset by the cover bv_thep_mong, each
' drawn by AddTH2 or AddTH9_MOC and labelled with count and diameter. DanhSoHieuThep is called
' first in the span and support routines to number the optional bar groups, and the caller's mark
' SH is checked against those numbers to choose which way the label goes. ve_pic_form_sxcad draws
' a scaled preview in millimetres onto a PictureBox bitmap. CocKhoanNhoiInfor reads pile values
' stored as XData on a curve and turns them into a Coc_khoan_nhoi.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Internal
Imports sxcad.mdl_thep_thay_doi_chieu_dai
Imports sxcad.mdl_class_CauKien
Imports sxcad.mdl_setup_sxcad
Partial Public Class Ve_Mong_bang_CAD

    ''' <summary>
    ''' Draws one bar per span between each pair of neighbouring list entries, so an empty or
    ''' one-entry list draws nothing. The bar is pulled in from both supports by L/BoSungNhip, where
    ''' L is the length stored on the right-hand entry. For example, ToaDo 0 and 6000 with L 6000
    ''' and BoSungNhip 4 give a bar from 1500 to 4500.
    ''' </summary>
    Sub VeTangCuong_Nhip(DanhSachListView As List(Of DanhSachInfo), xo As Double, yo As Double, TENCK As String, SLCK As Double, SH As String,
                          Fi As Double, slfa As Double, ToB As String, BoSungGoi As Double, BoSungNhip As Double, Nhom5 As Double, Nhom6 As Double, Nhom78 As Double)

        Dim sh1, sh2, sh3, sh4, sh5, sh6, sh7, sh8, sd As Integer
        DanhSoHieuThep(Nhom5, Nhom6, Nhom78, sh1, sh2, sh3, sh4, sd, sh5, sh6, sh7, sh8)
        Dim vtcn As Integer = 1
        For i As Integer = 0 To DanhSachListView.Count - 2
          Dim dsVao As DanhSachInfo = DanhSachListView(i)
          Dim dsra As DanhSachInfo = DanhSachListView(i + 1)
          Dim Ln = dsra.L
          Dim x1, x2 As Double
          x1 = dsVao.ToaDo + (1 / BoSungNhip * Ln)
          x2 = dsra.ToaDo - (1 / BoSungNhip * Ln)
          ' The sub-mark is SH plus a running suffix ".1", ".2", and so on, one for each span from
          ' left to right.
          Dim ShTh = SH & "." & vtcn.ToString
          AddTH2(xo, yo, x1, 0, x2, 0, ToB, TENCK, SLCK, ShTh, Fi, slfa, "MIVELIA.MBD.TCT.MB")
          ' SH is compared with the numbers from DanhSoHieuThep. The match decides whether the
          ' label uses the L1 or R1 form and whether its leader offset is +150 or -150. A mark
          ' that matches none of these numbers gets a bar but no label.
          If SH = sh3 Then
            KyHieuFaL1(x2, 0, 150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
          ElseIf SH = sh5 Then
            KyHieuFaL1(x2, 0, -150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
          ElseIf SH = sh4 Then
            KyHieuFaR1(x2, 0, -150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
          ElseIf SH = sh6 Then
            KyHieuFaR1(x2, 0, 150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
          End If
          vtcn += 1

        Next

    End Sub
    ''' <summary>
    ''' Draws one bar over each intermediate support, using indexes 1 to Count-2, so the first and
    ''' last supports get none. The bar reaches left by the left span's L/BoSungGoi and right by the
    ''' right span's L/BoSungGoi. For example, ToaDo 6000 with L 6000 on the left, 4000 on the right
    ''' and BoSungGoi 3 gives a bar from 4000 to about 7333.3.
    ''' </summary>
    Sub VeTangCuongGoi_Trunggian(DanhSachListView As List(Of DanhSachInfo), xo As Double, yo As Double, TENCK As String, SLCK As Double, SH As String,
                          Fi As Double, slfa As Double, ToB As String, BoSungGoi As Double, BoSungNhip As Double, Nhom5 As Double, Nhom6 As Double, Nhom78 As Double)

        Dim sh1, sh2, sh3, sh4, sh5, sh6, sh7, sh8, sd As Integer
        DanhSoHieuThep(Nhom5, Nhom6, Nhom78, sh1, sh2, sh3, sh4, sd, sh5, sh6, sh7, sh8)
        ' With fewer than three entries there is no intermediate support.
        If DanhSachListView.Count < 3 Then Exit Sub
        ' Suffixes here start at ".3", not ".1".
        Dim vtcn As Integer = 3
        For i As Integer = 1 To DanhSachListView.Count - 2
            Dim x1 As Double = DanhSachListView(i).ToaDo - (1 / BoSungGoi * DanhSachListView(i).L)
            Dim x2 As Double = DanhSachListView(i).ToaDo + (1 / BoSungGoi * DanhSachListView(i + 1).L)
            Dim ShTh = SH & "." & vtcn.ToString
            AddTH2(xo, yo, x1, 0, x2, 0, ToB, TENCK, SLCK, ShTh, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            If SH = sh3 Then
                KyHieuFaL1(x2, 0, 150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
            ElseIf SH = sh5 Then
                KyHieuFaL1(x2, 0, -150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
            ElseIf SH = sh4 Then
                KyHieuFaR1(x2, 0, -150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
            ElseIf SH = sh6 Then
                KyHieuFaR1(x2, 0, 150, 50, slfa & "%%c" & Fi, ShTh, xo, yo)
            End If
            vtcn += 1

        Next

    End Sub

    ''' <summary>
    ''' Both ends are pulled in by bv_thep_mong and the bar is drawn that far below y. When
    ''' Loai_DamLatNguoc is 1 the bar is straight with side "T"; otherwise it is drawn with hook
    ''' length M through AddTH9_MOC with side "B". For example, x1 0, x2 3000 and a cover of 50 give
    ''' a bar from 50 to 2950.
    ''' </summary>
    Sub VeThepDamTren(xo As Double, yo As Double, x1 As Double, x2 As Double, y As Double, M As Double, Fi As Double, slfa As Double, So_Hieu As String, TenCK As String, SLCK As Double, Loai_DamLatNguoc As Double)
            If Loai_DamLatNguoc = 1 Then
                AddTH2(xo, yo, x1 + bv_thep_mong, y - bv_thep_mong, x2 - bv_thep_mong, y - bv_thep_mong, "T", TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            Else
                AddTH9_MOC(xo, yo, x1 + bv_thep_mong, y - bv_thep_mong, x2 - bv_thep_mong, y - bv_thep_mong, M, "B", LA_TC, TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            End If
    End Sub
    ''' <summary>
    ''' This is the mirror of VeThepDamTren. The bar is drawn bv_thep_mong above y. The hooked form
    ''' is used only when Loai_DamLatNguoc is 1.
    ''' </summary>
    Sub VeThepDamDuoi(xo As Double, yo As Double, x1 As Double, x2 As Double, y As Double, M As Double, Fi As Double, slfa As Double, So_Hieu As String, TenCK As String, SLCK As Double, Loai_DamLatNguoc As Double)
            If Loai_DamLatNguoc = 1 Then
                AddTH9_MOC(xo, yo, x1 + bv_thep_mong, y + bv_thep_mong, x2 - bv_thep_mong, y + bv_thep_mong, M, "T", LA_TC, TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            Else
                AddTH2(xo, yo, x1 + bv_thep_mong, y + bv_thep_mong, x2 - bv_thep_mong, y + bv_thep_mong, "B", TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            End If
    End Sub
    ''' <summary>
    ''' This works like the bottom beam bar, except that a Boolean MOC chooses the hooked or
    ''' straight form.
    ''' </summary>
    Sub VeThepBangDuoi(xo As Double, yo As Double, x1 As Double, x2 As Double, y As Double, M As Double, Fi As Double, slfa As Double, So_Hieu As String, TenCK As String, SLCK As Double, MOC As Boolean)
            If MOC = True Then
                AddTH9_MOC(xo, yo, x1 + bv_thep_mong, y + bv_thep_mong, x2 - bv_thep_mong, y + bv_thep_mong, M, "T", LA_TC, TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            Else
                AddTH2(xo, yo, x1 + bv_thep_mong, y + bv_thep_mong, x2 - bv_thep_mong, y + bv_thep_mong, "B", TenCK, SLCK, So_Hieu, Fi, slfa, "MIVELIA.MBD.TCT.MB")
            End If
    End Sub
    ''' <summary>
    ''' Marks 1 to 5 are fixed. The groups that are present then get consecutive numbers from 6 in
    ''' the order group 5, group 6, groups 7 and 8. For example, nhom5 = 0, nhom6 = 2 and nhom78 = 1
    ''' give sh6 = 6, sh7 = 7 and sh8 = 8. Outputs for missing groups are left as the caller passed
    ''' them. A negative count matches neither the "&gt; 0" nor the "= 0" test, so it can end in the
    ''' Else branch.
    ''' </summary>
    Sub DanhSoHieuThep(ByVal nhom5 As Integer,
                        ByVal nhom6 As Integer,
                        ByVal nhom78 As Integer,
                        ByRef sh1 As Integer,
                        ByRef sh2 As Integer,
                        ByRef sh3 As Integer,
                        ByRef sh4 As Integer,
                        ByRef shdai As Integer,
                        ByRef sh5 As Integer,
                        ByRef sh6 As Integer,
                        ByRef sh7 As Integer,
                        ByRef sh8 As Integer)
        ' ==================== BƯỚC 1: Gán mặc định các thép T và B ====================
        sh1 = 1
        sh2 = 2
        sh3 = 3
        sh4 = 4
        shdai = 5
        If nhom5 > 0 AndAlso nhom6 = 0 AndAlso nhom78 = 0 Then
            ' Trường hợp 1: Chỉ có nhóm 5
            sh5 = 6
        ElseIf nhom6 > 0 AndAlso nhom5 = 0 AndAlso nhom78 = 0 Then
            ' Trường hợp 2: Chỉ có nhóm 6
            sh6 = 6
        ElseIf nhom6 = 0 AndAlso nhom5 = 0 AndAlso nhom78 > 0 Then
            ' Trường hợp 2: Chỉ có nhóm 7,8
            sh7 = 6
            sh8 = 7
        ElseIf nhom6 > 0 AndAlso nhom5 > 0 AndAlso nhom78 = 0 Then
            ' Trường hợp 3: Có nhóm 5 và nhóm 6 (không có 7,8)
            sh5 = 6
            sh6 = 7
        ElseIf nhom5 > 0 AndAlso nhom6 = 0 AndAlso nhom78 > 0 Then
            ' Trường hợp 5: Có nhóm 5 và 7,8
            sh5 = 6
            sh7 = 7
            sh8 = 8
        ElseIf nhom6 > 0 AndAlso nhom5 = 0 AndAlso nhom78 > 0 Then
            ' Trường hợp 4: Có nhóm 6 và 7,8
            sh6 = 6
            sh7 = 7
            sh8 = 8
        ElseIf nhom6 > 0 AndAlso nhom5 > 0 AndAlso nhom78 > 0 Then
            ' Trường hợp 6: Có đủ cả nhóm 5, 6, 7, 8
            sh5 = 6
            sh6 = 7
            sh7 = 8
            sh8 = 9
        Else
            ' Nếu không thuộc trường hợp nào (ví dụ tất cả đều = 0), giữ mặc định
        End If
    End Sub


End Class
''' <summary>
''' Keeps one bitmap and its Graphics for a PictureBox and maps logical millimetres, with Y pointing
''' up, onto pixels inside fixed margins. Only Clear refreshes the control, so after the other Draw
''' calls the caller must refresh it to see them.
''' </summary>
Public Class ve_pic_form_sxcad

    ''' <summary>
    ''' These are pixel margins, with more room left on the left and bottom sides.
    ''' </summary>
    Private algleft As Integer = 100
    Private algright As Integer = 50
    Private algbottom As Integer = 100
    Private algtop As Integer = 50


    Private bmp As Bitmap
    Private g As Graphics
    Private pic As PictureBox
    Private zoom As Double

    ' Constructor: truyền vào PictureBox và kích thước logic (VD: 400 x 300)
    Public Sub New(pictureBox As PictureBox, logicWidth As Double, logicHeight As Double)
        ' The bitmap has the control's size at construction, and zoom fits the logical size into
        ' the area inside the margins. For example, an 800×600 box and a 6000×3000 logical area
        ' give min(650/6000, 450/3000), which is about 0.108 pixels per mm.
        pic = pictureBox
        bmp = New Bitmap(pic.Width, pic.Height)
        g = Graphics.FromImage(bmp)
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        pic.Image = bmp

        ' Tính zoom: phóng theo tỷ lệ cho vừa vặn
        zoom = Math.Min((pic.Width - algleft - algright) / logicWidth, (pic.Height - algtop - algbottom) / logicHeight)
    End Sub

    ' Chuyển toạ độ logic (mm) sang toạ độ pixel
    Private Function LogicToScreenX(x As Double) As Integer
        Return algleft + CInt(x * zoom)
    End Function

    ''' <summary>
    ''' Logical y = 0 lands 100 pixels above the bottom edge.
    ''' </summary>
    Private Function LogicToScreenY(y As Double) As Integer
        ' Y AutoCAD dương lên trên, graphics Y dương xuống dưới nên đảo chiều
        Return pic.Height - algbottom - CInt(y * zoom)
    End Function

    ' Xoá toàn bộ và vẽ lại
    Public Sub Clear(Optional color As Color = Nothing)
        ' Nothing for a Color is Color.Empty, so passing Color.Empty also clears to white.
        If color = Nothing Then color = Color.White
        g.Clear(color)
        pic.Refresh()
    End Sub

    ' Vẽ đường thẳng logic
    Public Sub DrawLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, color As Color, Optional width As Integer = 2)
        Using p As New Pen(color, width)
            g.DrawLine(p,
                    LogicToScreenX(x1), LogicToScreenY(y1),
                    LogicToScreenX(x2), LogicToScreenY(y2))
        End Using
    End Sub

    ''' <summary>
    ''' The label is centred on the midpoint x and placed 450 logical units above y1, whatever y2
    ''' is.
    ''' </summary>
    Public Sub DrawArrow(x1 As Double, y1 As Double, x2 As Double, y2 As Double, color As Color, texts As String, Optional width As Integer = 1)
        Dim pen As New Pen(color, width)
        Dim cap As New Drawing2D.AdjustableArrowCap(3, 3, True) ' Tạo đầu mũi tên
        pen.CustomStartCap = cap
        pen.CustomEndCap = cap
        g.DrawLine(pen,
               LogicToScreenX(x1), LogicToScreenY(y1),
               LogicToScreenX(x2), LogicToScreenY(y2))
        ' The cap and pen are disposed here by hand because they are not in a Using block.
        cap.Dispose()
        pen.Dispose()
        Dim centerX As Double = (x1 + x2) / 2
        DrawText(texts, x:=centerX, y:=y1 + 450, color:=Color.Cyan, 250)
    End Sub

    ' Vẽ văn bản
    Public Sub DrawText(text As String, x As Double, y As Double, color As Color, Optional fontSize As Single = 250)
        ' The font scales with zoom but never drops below 1 point. The text is moved left by
        ' fontSize logical units, and y marks the top of the text because DrawString anchors at
        ' the top-left.
        Using font As New Font("Microsoft Sans Serif", CSng(Math.Max(1, fontSize * zoom)), FontStyle.Regular), brush As New SolidBrush(color)
            g.DrawString(text, font, brush,
                 CSng(LogicToScreenX(x - fontSize)), CSng(LogicToScreenY(y)))
        End Using
    End Sub

    ' Vẽ hình tròn theo toạ độ logic (D: đường kính tính bằng mm)
    Public Sub DrawCircle(x As Double, y As Double, D As Double, color As Color, texts As String, Optional penWidth As Integer = 1)
        Dim radius = D / 2
        Dim left = LogicToScreenX(x - radius)
        ' Because of the Y flip, the top-left corner of the bounding box comes from y + radius.
        Dim top = LogicToScreenY(y + radius)
        Dim size = CInt(D * zoom)
        Using p As New Pen(color, penWidth)
            g.DrawEllipse(p, left, top, size, size)
        End Using
        DrawText(texts, x:=x + (D / 4), y:=y + (D / 2), color:=Color.Cyan, 250)
    End Sub

    ' Vẽ hình chữ nhật
    Public Sub DrawRect(x As Double, y As Double, width As Double, height As Double, color As Color, Optional penWidth As Integer = 1)
        ' The top-left corner is taken at y + height for the same reason.
        Using p As New Pen(color, penWidth)
            g.DrawRectangle(p,
                    LogicToScreenX(x), LogicToScreenY(y + height),
                    CInt(width * zoom), CInt(height * zoom))
        End Using
    End Sub

    ' Lưu hình
    Public Shared Sub SaveImageFromPictureBox(pic As PictureBox)
        Using sfd As New SaveFileDialog()
            sfd.Title = "Lưu hình ảnh"
            sfd.Filter = "Ảnh PNG (*.png)|*.png"
            sfd.DefaultExt = "png"
            sfd.FileName = "Mong_Bang.png"

            ' Whatever image the control holds is saved as PNG, and the user is warned when it
            ' holds none.
            If sfd.ShowDialog() = DialogResult.OK Then
                If pic.Image IsNot Nothing Then
                    pic.Image.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Png)
                Else
                    MessageBox.Show("Không có hình để lưu!", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End Using
    End Sub


End Class
Public Class CocKhoanNhoiInfor


    Public CVS As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
    Public Curve As Autodesk.AutoCAD.DatabaseServices.Curve
    Public Count As Integer = 1
    Public dk_coc As Double = 0
    Public ctn As Double = 0
    Public cdd As Double = 0
    Public cdc As Double = 0
    Public bv As Double = 0
    Public a_con_ke As Double = 0
    Public D_sieu_am As Double = 0
    Public day_sieu_am As Double = 0
    Public D_lay_loi As Double = 0
    Public day_lay_loi As Double = 0
    Public tong_kl_thep As Double = 0
    Public tong_SL As Double = 0

    ''' <summary>
    ''' Every value stays 0 unless the curve carries XData for APP_XDATA_KL_CKN_VALLAVAN.
    ''' </summary>
    Public Sub New(cv As Autodesk.AutoCAD.DatabaseServices.Curve)

        Curve = cv
        Dim rb = cv.GetXDataForApplication(APP_XDATA_KL_CKN_VALLAVAN)
        If rb IsNot Nothing Then
            Dim tvs = rb.AsArray()
            ' Element 0 of AutoCAD XData is the registered application name, so the values are
            ' read from 1 to 12, and more than 12 entries are needed. Double.TryParse leaves 0 in
            ' any field whose text does not parse, using the current culture.
            If tvs.Length > 12 Then
                Double.TryParse(tvs(1).Value.ToString, dk_coc)
                Double.TryParse(tvs(2).Value.ToString, ctn)
                Double.TryParse(tvs(3).Value.ToString, cdd)
                Double.TryParse(tvs(4).Value.ToString, cdc)
                Double.TryParse(tvs(5).Value.ToString, bv)
                Double.TryParse(tvs(6).Value.ToString, a_con_ke)
                Double.TryParse(tvs(7).Value.ToString, D_sieu_am)
                Double.TryParse(tvs(8).Value.ToString, day_sieu_am)
                Double.TryParse(tvs(9).Value.ToString, D_lay_loi)
                Double.TryParse(tvs(10).Value.ToString, day_lay_loi)
                Double.TryParse(tvs(11).Value.ToString, tong_kl_thep)
                Double.TryParse(tvs(12).Value.ToString, tong_SL)

            End If
            ' When the coordinate list has more than 12 points, the stored dk_coc and cdd are
            ' replaced by the distances from point 1 to point 2 and from point 0 to point 1.
            Dim pts = vallavan.Mat_Bang_Cot.Coords.Coordinates(cv)
            If pts.Count > 12 Then
                dk_coc = pts(1).DistanceTo(pts(2))
                cdd = pts(0).DistanceTo(pts(1))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Count defaults to 1. KL_CKN is run on the new object before it is returned.
    ''' </summary>
    Public Function ToCoc_Khoan_Nhoi() As Coc_khoan_nhoi
        Dim coc = New Coc_khoan_nhoi("CKN", Count, dk_coc, ctn, cdd, cdc, bv, a_con_ke, D_sieu_am, day_sieu_am, D_lay_loi, day_lay_loi, tong_kl_thep, tong_SL)
        coc.KL_CKN()
        Return coc
    End Function

End Class
