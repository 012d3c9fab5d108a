' Handles the form's toolbar and drawing buttons: drawing one item per SYS_LIST_CC entry into
' AutoCAD, saving and opening project files, opening external pages, and starting a command.
' Saving writes the form's control state as text to the chosen file, plus a sibling .dat file with
' the same base name written by SaveDataToFileMB. Loading reads both back, restores the controls
' and refreshes two list boxes. currentFilePathNP is the shared state: Save reuses it, Save As and
' Open replace it only on OK, and each toolbar handler retitles the form from it. Ve_form_MongBang
' redraws a scaled preview in a PictureBox from the Liv_MB rows and the two side-length boxes.
Imports ExcelDataReader
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Math
Imports vallavan.Mat_Bang_Dam
Imports System.Drawing

Imports System.Net.NetworkInformation
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq

Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

#Region "VE NHIEU CO COT"

    ''' <summary>
    ''' Turns the option buttons into numeric codes, then calls Ve_Co_Cot once for each SYS_LIST_CC
    ''' entry, moving the insertion point left after each call.
    ''' </summary>
    Private Sub bVeNhieuCC_Click(sender As Object, e As EventArgs) Handles bVeNhieuCC.Click

        ' The document lock lasts for the whole handler and is released at End Using, also on the
        ' early Exit Sub path.
        Using Tr As DocumentLock = EDs.DOC().LockDocument()
            ' The form is hidden so the user can pick a point in the drawing.
            Me.Hide()

            ' The code is 1 to 4 for the first checked option in this order, or 0 if none is
            ' checked. For example, only Lech_TRAI1 checked gives 3.
            Dim ins_Lech As Double = If(Thong_thuong.Checked, 1,
                                If(Lech_PHAI1.Checked, 2,
                                    If(Lech_TRAI1.Checked, 3,
                                        If(Lech_2_ben.Checked, 4, 0))))

            Dim cob As Double = If(cob_dam_mep.Checked, 1, 0)
            ' Same scheme: mc_thuong gives 1, mc_lech_trai 2, mc_lech_phai 3, none 0.
            Dim mcDinhCot As Double = If(mc_thuong.Checked, 1, If(mc_lech_trai.Checked, 2, If(mc_lech_phai.Checked, 3, 0)))
            Dim NoiSoLeCC As Double = If(cb_NoiSoLeCC.Checked, 1, 0)


            Dim app As New Active_main
            ' When Kiem_Tra_Ban_Quyen99 returns False, Active_main is shown modally and the
            ' handler leaves before drawing. Me.Close is not reached on that path.
            If app.Kiem_Tra_Ban_Quyen99() = False Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(app)
                Exit Sub
            End If

            ' After ChonDiemChen, pt is the starting insertion point, copied into ptMoi so that pt
            ' itself is not moved by the loop.
            ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng...")
            Dim ptMoi As Point3d = pt  ' Khởi tạo điểm mới nếu cần thiết

            For Each c In SYS_LIST_CC
                Dim VeCC As New Ve_Mong_bang_CAD
                VeCC.Ve_Co_Cot(txtTenCauKien.Text, ToDouble(txtSoLuong.Text, 1),
                               ToDouble(txt_Trai.Text, 700), ToDouble(txt_Phai.Text, 700),
                               ins_Lech, cob, ToDouble(txtB.Text, 1400), ToDouble(txt_B1.Text, 700), ToDouble(txtH1.Text, 250), ToDouble(txtH2.Text, 250),
                               ToDouble(txtHD.Text, 700), ToDouble(txtBD.Text, 440), ToDouble(txtCDCC.Text, -50), ToDouble(txtCDTN.Text, -600), ToDouble(txtCDM.Text, -1950),
                               c.Ten_CC, c.SL_CC, c.Xcc, c.Ycc, c.Hcc, c.SL_fa1, c.DK_fa1, c.SL_fa2, c.SL_fa3, c.DK_dai, c.A_dai, mcDinhCot,
                               TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB), ptMoi, NoiSoLeCC)
                ' Each next item starts 2·B further left. With txtB at 1400 and a start X of 0,
                ' items go at 0, -2800, -5600, and so on.
                ptMoi = New Point3d(ptMoi.X - 2 * ToDouble(txtB.Text, 1400), ptMoi.Y, ptMoi.Z)
            Next

            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")

            ' Close runs inside the Using block, so the document is still locked while the form
            ' closes.
            Me.Close()
        End Using
    End Sub
#End Region

#Region "Save File"
    ''' <summary>
    ''' With no current path this behaves like Save As. Otherwise it overwrites the file last saved
    ''' or opened.
    ''' </summary>
    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        If String.IsNullOrEmpty(currentFilePathNP) Then
            ' Nếu chưa có file nào, gọi chức năng Lưu File
            SaveAs(Me)
        Else
            ' Lưu dữ liệu vào file đã mở
            SaveFile(Me, currentFilePathNP)
        End If
        ' If Save As was cancelled and no path existed, GetFileName gets an empty path and the
        ' title ends with nothing after the dash.
        Me.Text = "vallaVan - Vẽ Móng băng, tạo 3D, xuất khối lượng | www.altarix.com - " & System.IO.Path.GetFileName(currentFilePathNP)
    End Sub

    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Open(Me)
        Me.Text = "vallaVan - Vẽ Móng băng, tạo 3D, xuất khối lượng | www.altarix.com - " & System.IO.Path.GetFileName(currentFilePathNP)
    End Sub
    Private Sub TS_SaveAs_Click(sender As Object, e As EventArgs) Handles TS_SaveAs.Click
        SaveAs(Me)
        Me.Text = "vallaVan - Vẽ Móng băng, tạo 3D, xuất khối lượng | www.altarix.com - " & System.IO.Path.GetFileName(currentFilePathNP)
    End Sub

    ''' <summary>
    ''' currentFilePathNP changes only when the dialog returns OK, so cancelling keeps the previous
    ''' path.
    ''' </summary>
    Public Sub SaveAs(MyForm As Form)
        Dim saveFileDialog As New SaveFileDialog
        ' The filter and default name are both built from EXTENSION_FILE, so saved and opened
        ' files share one extension.
        saveFileDialog.Filter = "vallaVan Files (*" & EXTENSION_FILE & ")|*" & EXTENSION_FILE
        saveFileDialog.DefaultExt = EXTENSION_FILE
        saveFileDialog.FileName = "Mong Bang" & EXTENSION_FILE

        If saveFileDialog.ShowDialog = DialogResult.OK Then
            currentFilePathNP = saveFileDialog.FileName
            SaveFile(MyForm, currentFilePathNP)
        End If
    End Sub

    ''' <summary>
    ''' Open sets the path and loads only on OK. The preview redraw below runs in both cases, from
    ''' whatever the controls hold.
    ''' </summary>
    Public Sub Open(MyForm As Form)
        Dim openFileDialog As New OpenFileDialog
        openFileDialog.Filter = "vallaVan Files (*" & EXTENSION_FILE & ")|*" & EXTENSION_FILE
        openFileDialog.DefaultExt = EXTENSION_FILE
        openFileDialog.FileName = "Mong Bang" & EXTENSION_FILE

        If openFileDialog.ShowDialog = DialogResult.OK Then
            currentFilePathNP = openFileDialog.FileName
            LoadFile(MyForm, currentFilePathNP)
        End If
        Dim ve_pic As New Ve_form_MongBang
        ' The preview reads Liv_MB and the text boxes after LoadFile has restored them.
        ve_pic.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub


    ''' <summary>
    ''' Order matters: the control-state text is written first, then missing column lists are
    ''' filled, then the .dat file is written beside it.
    ''' </summary>
    Public Sub SaveFile(MyForm As Form, filePath As String)
        'Logic lưu dữ liệu của chương trình vào file khác, tham số truyền vào là File đích
        ' Thu thập dữ liệu từ form thành chuỗi để lưu
        Dim stringData As String = GetStringFromControlStateNP(MyForm)
        ' WriteAllText replaces any existing content of the target file.
        System.IO.File.WriteAllText(filePath, stringData)

        ' Đảm bảo danh sách cổ cột của mỗi móng băng đã được khởi tạo trước khi sử dụng
        For Each MB In SYS_LIST_MB
            ' Entries of SYS_LIST_MB with no DanhSachCoCot get an empty list, so each entry
            ' carries a list when SaveDataToFileMB runs.
            If MB.DanhSachCoCot Is Nothing Then
                MB.DanhSachCoCot = New List(Of TrucHelper.CoCot)()
            End If
        Next

        'Lưu danh sách móng băng và dữ liệu riêng vào file .dat kèm theo
        Dim datFilePath As String = Path.GetDirectoryName(filePath) & "\" & Path.GetFileNameWithoutExtension(filePath) & ".dat"
        SaveDataToFileMB(datFilePath, Nothing, Nothing)

        MsgBox("Đã lưu file!")
    End Sub

    ''' <summary>
    ''' Does nothing and shows no message when filePath does not exist. All reading happens inside
    ''' the Try block.
    ''' </summary>
    Public Sub LoadFile(MyForm As Form, filePath As String)
        'Logic load dữ liệu của chương trình từ file khác vào chương trình, tham số truyền vào là File đích
        If System.IO.File.Exists(filePath) Then
            Try
                ' Đọc dữ liệu từ tệp XML
                Dim xmlData As String = System.IO.File.ReadAllText(filePath)

                ' Chuyển chuỗi XML thành list control state trung gian
                Dim controlStates As List(Of StateControl) = frm_MongBangS.DeserializeXmlStringToObject(Of List(Of StateControl))(xmlData)

                ' Khôi phục giá trị từ list control state vào Form
                RestoreSettingsToForm(MyForm, controlStates)


                'Đọc file .dat nếu nó tồn tại
                Dim datFilePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(filePath),
                                                                   System.IO.Path.GetFileNameWithoutExtension(filePath) & ".dat")

                ' A missing .dat file is not treated as an error. The controls stay restored, the
                ' message names the expected path, and the list boxes are still refreshed.
                If System.IO.File.Exists(datFilePath) Then
                    LoadDataFromFileMB(datFilePath)
                Else
                    MsgBox("Không tìm thấy file dữ liệu móng đi kèm (.dat):" & vbCrLf & datFilePath)
                End If

                'Hien thi ket qua load len 2 listbox
                TrucHelper.HienThiDanhSach_MB(lb_MB)
                TrucHelper.HienThiDanhSach_CC(lib_cc)

            Catch ex As System.Exception
                ' Failures from reading, parsing, restoring or .dat loading all end up here.
                ' Controls restored before the failure keep their new values.
                MsgBox("Lỗi khi load file: " & ex.Message)
            End Try
        End If

    End Sub

#End Region

#Region "#Youtube"
    ''' <summary>
    ''' Each link button hands one stored link field to OpenBrowser.
    ''' </summary>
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

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' Setting LinkVisited switches the label to its visited color.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VMB)
    End Sub

    ''' <summary>
    ''' The form closes first, then the command is queued. The trailing space ends the command
    ''' string, and SendStringToExecute runs it once AutoCAD is idle, without echo.
    ''' </summary>
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Close()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub
#End Region

End Class


''' <summary>
''' Draws a 2D preview of the footing outline, axis lines, dimensions and labels into a PictureBox
''' through ve_pic_form_sxcad.
''' </summary>
Public Class Ve_form_MongBang
    ''' <summary>
    ''' Column 2 of each Liv_MB row is an axis position. Columns 3 and 4 are scaled by 1.5 for
    ''' drawing, and their raw values are shown in the dimension labels.
    ''' </summary>
    Public Sub Ve_Form_MongBang(PicMB As PictureBox, Liv_MB As ListView, txt_Trai As TextBox, txt_Phai As TextBox, cob_dam_mep As Boolean)
        ' With no rows or non-numeric side lengths, nothing is drawn and the picture is left as it
        ' was.
        If Liv_MB.Items.Count = 0 Then Exit Sub
        If Not IsNumeric(txt_Trai.Text) Or Not IsNumeric(txt_Phai.Text) Then Exit Sub


        Dim A1 As Double = 450
        Dim A2 As Double = 450
        Dim A3 As Double = 75

        ' Both branches keep A1+A2+A3 at 975 (450+450+75 or 975+0+0). The total height therefore
        ' stays 2475, and only the internal split changes.
        If cob_dam_mep = True Then
            A1 = 975
            A2 = 0
            A3 = 0
        Else
            A1 = 450
            A2 = 450
            A3 = 75
        End If

        Dim Bw As Double = 1500

        Dim Tencc1 As String = Liv_MB.Items(0).SubItems(0).Text
        Dim Ten_cc_cuoi As String = Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(0).Text

        Dim MC_dau_dam1 As Double = Val(Liv_MB.Items(0).SubItems(2).Text)
        Dim B11 As Double = Val(Liv_MB.Items(0).SubItems(3).Text) * 1.5
        Dim H11 As Double = Val(Liv_MB.Items(0).SubItems(4).Text) * 1.5

        Dim MC_cuoi As Double = Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text)

        ' Width is left side + right side + the last row's axis position, for example 700 + 700 +
        ' 6000 = 7400.
        Dim Tong_dai_w As Double = Val(txt_Trai.Text) + Val(txt_Phai.Text) + Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text)
        Dim Tong_cao As Double = A1 + A2 + A3 + Bw

        '**************** *****************************************
        Dim ve_pic As New ve_pic_form_sxcad(PicMB, Tong_dai_w, Tong_cao)

        ' Even-numbered p values are X and odd-numbered are Y of consecutive outline points. They
        ' are reassigned on each loop pass, and the values from the last pass are used after the
        ' loop.
        Dim p0, p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13 As Double
        Dim p14, p15, p16, p17, p18, p19, p20, p21, p22, p23, p24, p25, p26, p27 As Double
        Dim B12 As Double

        '*************************************** 
        Dim MC_goc_trai As Double = -600
        ' Dimension lines sit at y = -600 below the outline and at 2775 above it with the default
        ' heights.
        Dim MC_goc_cao As Double = A1 + A2 + A3 + Bw + 300


        'Vòng lặp vẽ nếu đối tượng ListView tồn tại
        For k As Integer = 0 To Liv_MB.Items.Count - 1

            ' After the loop, B12 and H12 keep the last row's values, which the right-end outline
            ' and the last width dimension use.
            B12 = Val(Liv_MB.Items(k).SubItems(3).Text) * 1.5
            Dim H12 As Double = Val(Liv_MB.Items(k).SubItems(4).Text) * 1.5
            Dim MC_dau_dam2 As Double = Val(Liv_MB.Items(k).SubItems(2).Text)

            Dim tencc As String = Liv_MB.Items(k).SubItems(0).Text

            '*************************************** 
            p0 = -Val(txt_Trai.Text) : p1 = 0
            p2 = p0 : p3 = A1
            p4 = -H11 : p5 = A1 + A2
            p6 = p4 : p7 = A1 + A2 + A3
            p8 = p6 : p9 = A1 + A2 + A3 + Bw
            p10 = p8 + B11 : p11 = p9
            p12 = p10 : p13 = p7
            ' A row's part spans from MC - H12 to MC - H12 + B12. For example, MC 3000 with
            ' columns 3 and 4 at 300 and 200 gives x from 2700 to 3150.
            p14 = MC_dau_dam2 - H12 : p15 = p7
            p16 = p14 : p17 = p9
            p18 = MC_dau_dam2 - H12 + B12 : p19 = p9
            p20 = p18 : p21 = p7
            p22 = p20 : p23 = p5
            p24 = MC_cuoi + Val(txt_Phai.Text) : p25 = p3
            p26 = p24 : p27 = p1
            '*************************************** 
            '******************vẽ đường mốc đầu đuôi dầm đáy
            Dim TimCot As Integer = CInt(Val(Liv_MB.Items(k).SubItems(2).Text))
            ' CInt rounds the axis position before drawing the vertical reference line.
            ve_pic.DrawLine(TimCot, MC_goc_trai, TimCot, MC_goc_cao, Color.DimGray, 1)
            '*************************************** 
            'V1
            ve_pic.DrawLine(p14, p15, p16, p17, Color.Chocolate, 2)
            'V2
            ve_pic.DrawLine(p18, p19, p20, p21, Color.Chocolate, 2)
            'V3
            ve_pic.DrawLine(p16, p17, p18, p19, Color.Chocolate, 2)
            '*************************************** 
            'vẽ đoạn mốc khoảng cách cột
            If k < Liv_MB.Items.Count - 1 Then
                ' The next row's values place the bottom segment between this part's right edge
                ' and the next part's left edge at height p13.
                Dim B13 As Double = Val(Liv_MB.Items(k + 1).SubItems(3).Text) * 1.5
                Dim H13 As Double = Val(Liv_MB.Items(k + 1).SubItems(4).Text) * 1.5

                ' CType on the text throws for non-numeric text, whereas Val gives 0.
                Dim d1 As Double = CType(Liv_MB.Items(k).SubItems(2).Text, Double)
                Dim d2 As Double = CType(Liv_MB.Items(k + 1).SubItems(2).Text, Double)
                '*************************************** 
                'vẽ đoạn thẳng dầm đáy 
                ve_pic.DrawLine(d1 - H12 + B12, p13, d2 - H13, p13, Color.YellowGreen, 2)
                ' The label shows the spacing d2 - d1, for example 3000 and 7000 give "4000".
                ' Circles are drawn here for every row except the last.
                ve_pic.DrawArrow(d1, MC_goc_trai, d2, MC_goc_trai, Color.DimGray, CType(d2 - d1, String), 1)
                'vẽ đoạn thẳng chiều dài từng đoạn móng băng
                ve_pic.DrawArrow(p16, MC_goc_cao, p18, MC_goc_cao, Color.DimGray, CType(B12 / 1.5, String), 1)
                ve_pic.DrawCircle(d1, MC_goc_trai - 400, 500, Color.DimGray, tencc, 1)
            End If
        Next
        ' The zero reference line and the outline pieces below use the left side from the first
        ' row (H11, B11) and the right side from the last loop pass.
        ve_pic.DrawLine(0, MC_goc_trai, 0, MC_goc_cao, Color.DimGray, 1)
        '*************************************** 
        'V10
        ve_pic.DrawLine(p0, p1, p2, p3, Color.YellowGreen, 2)
        'V9
        ve_pic.DrawLine(p2, p3, p4, p5, Color.YellowGreen, 2)
        'V8
        ve_pic.DrawLine(p4, p5, p6, p7, Color.Chocolate, 2)
        'V7
        ve_pic.DrawLine(p6, p7, p8, p9, Color.Chocolate, 2)
        'V6
        ve_pic.DrawLine(p8, p9, p10, p11, Color.Chocolate, 2)
        'V5
        ve_pic.DrawLine(p10, p11, p12, p13, Color.Chocolate, 2)
        'V11
        ve_pic.DrawLine(p20, p21, p22, p23, Color.YellowGreen, 2)
        'V12
        ve_pic.DrawLine(p22, p23, p24, p25, Color.YellowGreen, 2)
        'V13
        ve_pic.DrawLine(p24, p25, p26, p27, Color.YellowGreen, 2)
        'V14
        ve_pic.DrawLine(p26, p27, p0, p1, Color.YellowGreen, 2)


        '*************************************** 
        'vẽ kích thước tổng dầm vế thành
        ve_pic.DrawArrow(p8, MC_goc_cao, p10, MC_goc_cao, Color.DimGray, CType(B11 / 1.5, String), 1)

        'vẽ đoạn thẳng dài kích thước đầu dầm bên trái
        ve_pic.DrawArrow(p0, MC_goc_trai, 0, MC_goc_trai, Color.DimGray, txt_Trai.Text, 1)

        'vẽ đoạn thẳng khoảng cách tim cột đầu tiên đến mép bìa cột bên trái
        ve_pic.DrawArrow(0, MC_goc_trai, MC_dau_dam1, MC_goc_trai, Color.DimGray, CType(MC_dau_dam1, String), 1)

        'vẽ đoạn thẳng khoảng cách tim cột cuối cùng đến mép bìa cột bên phải
        ve_pic.DrawArrow(MC_cuoi, MC_goc_trai, p24, MC_goc_trai, Color.DimGray, txt_Phai.Text, 1)

        'vẽ đoạn thẳng chiều dài từng đoạn móng băng
        ve_pic.DrawArrow(p16, MC_goc_cao, p18, MC_goc_cao, Color.DimGray, CType(B12 / 1.5, String), 1)

        'vẽ đoạn thẳng tên cột
        ve_pic.DrawCircle(0, MC_goc_trai - 400, 500, Color.DimGray, Tencc1, 1)
        ' The last row's name circle sits at its axis position, while the first row's circle is
        ' drawn at x = 0.
        ve_pic.DrawCircle(MC_cuoi, MC_goc_trai - 400, 500, Color.DimGray, Ten_cc_cuoi, 1)

    End Sub

End Class
