' Scans lintel polylines in the active AutoCAD drawing one floor at a time and turns every floor
' scanned so far into a priced quantity table. TKL_LanhTo_VALLAVAN asks for a floor name, selects
' polylines carrying MELRONIA_VALLAVAN XData, sorts them, merges identical ones into LanhTo
' objects and appends them to DsTang before calling TinhKhoiLuong. TinhKhoiLuong reloads the norm
' lists, reprices them, and rebuilds the whole table from DsTang: three summary rows, one each for
' norms 77, 78 and 79, each followed by one detail row per lintel. DsTang lives on the instance,
' so each successful scan adds a floor and the table grows.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam


Public Class TKL_LanhTo
    ''' <summary>
    ''' DMS and DGT are reloaded at the start of every TinhKhoiLuong call; DKL is public and holds
    ''' the priced norms whose quantities are written by that call.
    ''' </summary>
    Private DMS As New List(Of DinhMuc)
    Public DKL As New List(Of DinhMuc)
    Private DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' Floors accumulate here across calls; the shown code only adds to it, so repeated scans of
    ''' the same floor appear twice.
    ''' </summary>
    Private DsTang As New List(Of TangLanhToInfo)
    Private Class TangLanhToInfo
        Public TenTang As String
        Public LanhTos As List(Of LanhTo)
    End Class
    Public Sub TKL_LanhTo_VALLAVAN(dtg_Tong_KL As DataGrid,
                               txt_tong_gia_tri_cong_trinh As TextBox)
        ' The suggested name counts floors already stored, so after two scans the default is "Tầng
        ' 3"; cancelling or entering blank text ends the command.
        Dim tenTang As String = InputBox("Nhập tên tầng (VD: Tầng 1, Tầng 2, ...):",
                                     "Quét Lanh Tô",
                                     "Tầng " & (DsTang.Count + 1).ToString())
        If String.IsNullOrWhiteSpace(tenTang) Then Exit Sub

        Dim dwg = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = dwg.Editor
        ' ================== CHỌN POLYLINE (BẮT BUỘC) ==================
        Dim filter = New SelectionFilter({
            New TypedValue(0, "*POLYLINE"),
            New TypedValue(-3),
            New TypedValue(1001, "MELRONIA_VALLAVAN")
        })
        ' The filter keeps any polyline type (the *POLYLINE wildcard) and, through the -3/1001
        ' pair, only those with XData registered under MELRONIA_VALLAVAN.
        Dim psr = ed.GetSelection(filter)
        If psr.Status <> PromptStatus.OK Then Exit Sub
        Dim db = HostApplicationServices.WorkingDatabase
        Dim lstLT = New List(Of LanhTo)

        Using tr = db.TransactionManager.StartTransaction()

            Dim cvs = New List(Of Curve)
            For Each id As SelectedObject In psr.Value
                ' Anything that is not a Curve is skipped.
                Dim cv = TryCast(tr.GetObject(id.ObjectId, OpenMode.ForRead), Curve)
                If cv Is Nothing Then Continue For

                ' ---- CHECK XDATA ĐÚNG LẦN NÀY ----
                Dim xd = cv.GetXDataForApplication("MELRONIA_VALLAVAN")
                ' XData is checked again per object, so only entities tagged for this application
                ' reach the list.
                If xd Is Nothing Then
                    Continue For
                End If

                ' ---- CHECK CÓ SINH RA BOUNDS ----
                If Not cv.Bounds.HasValue Then
                    Continue For
                End If
                ' Only curves with XData and a bounding box get here; the box is needed for
                ' sorting below.
                cvs.Add(cv)
            Next
            ' Sorts left to right by centre X rounded to 0.1, then top to bottom, because Y is
            ' negated: centres (10.04, 5) and (10.01, 8) both round to X 10.0, so the one at Y 8
            ' comes first.
            Dim lts = cvs.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center().X, 1)) _
               .ThenBy(Function(x) Math.Round(-(x.Bounds.Value.Center().Y), 1)).ToList()
            Dim ltos = lts.Select(Function(x) New LanhTo_info(x)).ToList()
            ' ================== GỘP AO NẾP → MỘT LANH TÔ / MỘT BỘ THÉP ==================
            Dim lstGop = New List(Of LanhTo_info)
            ' Merges lintels whose lt_Ltuong, lt_H1 and lt_thep are exactly equal into the first
            ' one found; that first entry keeps its own starting Count and collects the others'
            ' curves.
            For Each lt In ltos
                Dim ao = lstGop.FirstOrDefault(
                Function(x) x.lt_Ltuong = lt.lt_Ltuong AndAlso
                        x.lt_H1 = lt.lt_H1 AndAlso
                        x.lt_thep = lt.lt_thep
            )

                If ao IsNot Nothing Then
                    ao.Count += 1
                    ao.CVS.Add(lt.Curve)
                Else
                    lstGop.Add(lt)
                    ' CVS is created only for the first lintel of a group, and its own curve is
                    ' added so that every curve in the group is held there.
                    lt.CVS = New DBObjectCollection
                    lt.CVS.Add(lt.Curve)
                End If
            Next

            ' ================== TẠO LANH TÔ CHÍNH ==================
            For Each laoto In lstGop
                ' Each merged group becomes one LanhTo in sorted order, so the per-floor numbering
                ' later follows this order.
                lstLT.Add(laoto.ToLanhto)
            Next
            tr.Commit()
        End Using

        ' ================== KẾT QUẢ ==================
        If lstLT.Count = 0 Then
            ' With no lintels found the floor is not recorded and the table is left unchanged.
            System.Windows.MessageBox.Show("Không tìm thấy lanh tô nào.", "Thông báo")
            Exit Sub
        End If

        DsTang.Add(New TangLanhToInfo With {
            .TenTang = tenTang,
            .LanhTos = lstLT
        })
        ' The table is rebuilt from every stored floor, not only the one just scanned.
        TinhKhoiLuong(dtg_Tong_KL,
                      txt_tong_gia_tri_cong_trinh)
    End Sub
    Private Sub TinhKhoiLuong(dtg_Tong_KL As DataGrid,
                              txt_tong_gia_tri_cong_trinh As TextBox)
        Try
            ' Each row has 12 columns: seven cost columns followed by name, count and three
            ' dimensions.
            Dim dtve10 = New List(Of List(Of String))
            Dim row0 = New List(Of String) From {"STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng", "Đơn giá", "Thành tiền",
                                             "Tên", "Số lượng", "Dài", "Rộng", "Cao"}
            dtve10.Add(row0)

            Dim index As Integer = 1
            ' Norms and prices are reloaded every time, so quantities from earlier runs start
            ' fresh before being summed again.
            DGT = TaiFileDinhMuc.TaiFileGiaThang()
            DMS = TaiFileDinhMuc.TaiFile(Nothing)
            DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' When no setting is stored, the defaults 10.9, 12.0 and 8.0 are used as the three
            ' rates passed to TinhDonGia.Calculate.
            Dim cpGT As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
            TinhDonGia.Calculate(DKL, DMS, DGT, Maths.CDouble(cpGT, 0), Maths.CDouble(cpLN, 0), Maths.CDouble(cpVAT, 0))

            ' These lists are taken after Calculate, so they hold the freshly computed prices.
            Dim Don_gia_vk3 As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
            Dim Ma_hieu As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
            Dim Ten_cong_viec As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim Don_vi As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList

            ' Every quantity is reset before the three lintel totals are written back through
            ' UpdateDM.
            For Each dm As DinhMuc In DKL
                dm.KhoiLuong = 0
            Next
            ' The three blocks below share one layout and differ only in norm index and summed
            ' value (VK1, thep1, BT1); DKL must hold at least 80 entries or the indexing throws
            ' and the Catch reports it.
            Dim indexdinhmuc1 As Integer = 77
            row0 = New List(Of String)
            row0.Add(index.ToString())
            row0.Add(Ma_hieu(indexdinhmuc1))
            row0.Add(Ten_cong_viec(indexdinhmuc1))
            row0.Add(Don_vi(indexdinhmuc1))
            Dim dtve10Con1 = New List(Of List(Of String))
            Dim tongkhoiluongLanhTô As Double = 0
            index += 1

            For Each tang In DsTang
                Dim tenTang = tang.TenTang & "."
                For Each LanhTo In tang.LanhTos
                    ' stt is the lintel's 1-based position within its floor, so numbering restarts
                    ' on each floor.
                    Dim stt = tang.LanhTos.IndexOf(LanhTo) + 1
                    Dim RowLanhTo As New List(Of String)
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    ' Detail text reads floor name, a dot, lintel name and number, then the
                    ' formula string and its value to two decimals.
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt & ": " & LanhTo.VK1s & " = " & Draws.ToStr(LanhTo.VK1, 2))
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    tongkhoiluongLanhTô += LanhTo.VK1
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt)
                    RowLanhTo.Add(LanhTo.sl.ToString)
                    RowLanhTo.Add(LanhTo.L.ToString("0.###"))
                    RowLanhTo.Add(LanhTo.B1.ToString("0.###"))
                    RowLanhTo.Add(LanhTo.H1.ToString("0.###"))
                    dtve10Con1.Add(RowLanhTo)
                Next
            Next
            ' The summary row gets the total quantity, the unit price and price times total; for
            ' example 1,000,000 × 2.5 gives "2,500,000", and "#,###" renders zero as an empty
            ' string.
            row0.Add(Draws.ToStr(tongkhoiluongLanhTô, 2))
            row0.Add((Don_gia_vk3(indexdinhmuc1)).ToString("#,###"))
            row0.Add((Don_gia_vk3(indexdinhmuc1) * tongkhoiluongLanhTô).ToString("#,###"))
            dtve10.Add(row0)
            dtve10.AddRange(dtve10Con1)
            ' Count − 5 leaves the first 7 columns, and the blank ones add nothing, so each detail
            ' line passed to UpdateDM is just its description text.
            TaiFileDinhMuc.UpdateDM(DKL(indexdinhmuc1), tongkhoiluongLanhTô, "LANH TÔ",
                     dtve10Con1.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            '----------------------------------------------------------------------
            Dim indexdinhmuc2 As Integer = 78
            row0 = New List(Of String)
            row0.Add(index.ToString())
            row0.Add(Ma_hieu(indexdinhmuc2))
            row0.Add(Ten_cong_viec(indexdinhmuc2))
            row0.Add(Don_vi(indexdinhmuc2))
            dtve10Con1 = New List(Of List(Of String))
            tongkhoiluongLanhTô = 0
            index += 1

            For Each tang In DsTang
                Dim tenTang = tang.TenTang & "."
                For Each LanhTo In tang.LanhTos
                    Dim stt = tang.LanhTos.IndexOf(LanhTo) + 1
                    Dim RowLanhTo As New List(Of String)
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    ' Steel rows leave the three dimension columns blank.
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt & ": " & LanhTo.thep1s & " = " & Draws.ToStr(LanhTo.thep1, 2))
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    tongkhoiluongLanhTô += LanhTo.thep1
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt)
                    RowLanhTo.Add(LanhTo.sl.ToString)
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    dtve10Con1.Add(RowLanhTo)
                Next
            Next
            row0.Add(Draws.ToStr(tongkhoiluongLanhTô, 2))
            row0.Add((Don_gia_vk3(indexdinhmuc2)).ToString("#,###"))
            row0.Add((Don_gia_vk3(indexdinhmuc2) * tongkhoiluongLanhTô).ToString("#,###"))
            dtve10.Add(row0) ' đã có tổng lanh tô
            dtve10.AddRange(dtve10Con1)
            TaiFileDinhMuc.UpdateDM(DKL(indexdinhmuc2), tongkhoiluongLanhTô, "LANH TÔ",
                     dtve10Con1.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            '-------------------------------------------------------------------------------
            Dim indexdinhmuc3 As Integer = 79
            row0 = New List(Of String)
            row0.Add(index.ToString())
            row0.Add(Ma_hieu(indexdinhmuc3))
            row0.Add(Ten_cong_viec(indexdinhmuc3))
            row0.Add(Don_vi(indexdinhmuc3))
            dtve10Con1 = New List(Of List(Of String))
            tongkhoiluongLanhTô = 0
            index += 1

            For Each tang In DsTang
                Dim tenTang = tang.TenTang & "."
                For Each LanhTo In tang.LanhTos
                    Dim stt = tang.LanhTos.IndexOf(LanhTo) + 1
                    Dim RowLanhTo As New List(Of String)
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    ' Concrete rows repeat the dimensions of the first block with BT1 as the
                    ' summed value.
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt & ": " & LanhTo.BT1s & " = " & Draws.ToStr(LanhTo.BT1, 2))
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    tongkhoiluongLanhTô += LanhTo.BT1
                    RowLanhTo.Add("")
                    RowLanhTo.Add("")
                    RowLanhTo.Add(tenTang & LanhTo.Ten & stt)
                    RowLanhTo.Add(LanhTo.sl.ToString)
                    RowLanhTo.Add(LanhTo.L.ToString("0.###"))
                    RowLanhTo.Add(LanhTo.B1.ToString("0.###"))
                    RowLanhTo.Add(LanhTo.H1.ToString("0.###"))
                    dtve10Con1.Add(RowLanhTo)
                Next
            Next
            row0.Add(Draws.ToStr(tongkhoiluongLanhTô, 2))
            row0.Add((Don_gia_vk3(indexdinhmuc3)).ToString("#,###"))
            row0.Add((Don_gia_vk3(indexdinhmuc3) * tongkhoiluongLanhTô).ToString("#,###"))
            dtve10.Add(row0)
            dtve10.AddRange(dtve10Con1)
            TaiFileDinhMuc.UpdateDM(DKL(indexdinhmuc3), tongkhoiluongLanhTô, "LANH TÔ",
                     dtve10Con1.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            ' The grand total is computed over the whole table, header and detail rows included,
            ' by mdll_TKL.TinhTongCong.
            Dim tongCong = mdll_TKL.TinhTongCong(dtve10)
            ' The text box is optional; only the grid must be supplied.
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
                txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần Lanh tô là: " & tongCong.ToString("#,###") & " VNĐ"
            End If
            ' The row lists are turned into a DataTable by mdll_TKL.TaoDataTable, and its default
            ' view is bound to the grid.
            If dtve10.Count > 1 Then dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(dtve10).DefaultView
        Catch ex As Exception
            ' Any failure while loading norms, pricing or building rows is shown with its stack
            ' trace, and the grid keeps its previous content.
            System.Windows.MessageBox.Show("Lỗi tính khối lượng lanh tô: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub
End Class
