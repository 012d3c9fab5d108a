Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Windows.Controls
Imports sxcad.sxCAD
Imports vallavan.DuToan

Module mdll_TKL
#Region "Đổ Khối Lượng Vào Bảng DuToan nghiệm thu"
    ''' <summary>
    ''' Generic - Thêm các hạng mục (ô + cột phụ) vào danh sách strs và cập nhật đơn giá Định Mức.
    ''' Thay thế 5 function ThemOTrongX_ThanhStrs và 1 function ThemMongBangThanhStrs.
    ''' 
    ''' Cách dùng:
    '''   ' Tường/Dầm/TamBac/SanBoc:
    '''   ThemHangMuc(strs, stt, dklIndex, maHieuIndex, maHieu_dt, noiDung_dt, donVi_dt, donGia_dt, DKL, dsW, Function(w) w.TenO, Function(w) $"{w.L}x{w.H}", Function(w) w.Cong, Function(w) {(w.L-w.DayCong).ToString()}, hangMuc)
    '''   ' Móng bè:
    '''   ThemHangMuc(strs, stt, dklIndex, maHieuIndex, maHieu_dt, noiDung_dt, donVi_dt, donGia_dt, DKL, dsW, Function(w) w.TenODai, Function(w) $"{w.TenODai}CĐ11x4", Function(w) w.CL2, Function(w) {w.ChieuDai.ToString(), w.DayCong.ToString(), "", w.TenODai}, hangMuc)
    ''' </summary>
    Public Sub ThemHangMuc(Of T)(ByVal strs As List(Of List(Of String)), ByRef stt As Integer,
                                ByVal dklIndex As Integer, ByVal maHieuIndex As Integer,
                                ByVal MaHieu_dt As List(Of String), ByVal NoiDung_dt As List(Of String),
                                ByVal DonVi_dt As List(Of String), ByVal DonGia_dt As List(Of Double),
                                ByVal DKL As List(Of DuToan.DinhMuc), ByVal dsMong As List(Of T),
                                ByVal getTen As Func(Of T, String), ByVal getDienGiai As Func(Of T, String),
                                ByVal getKhoiLuong As Func(Of T, Double), ByVal getCotPhu As Func(Of T, List(Of String)),
                                ByVal hangMuc As String)
        ' Code, name, unit and price come from maHieuIndex, while the norm passed to UpdateDM is
        ' DKL(dklIndex). The two indexes are independent.
        Dim strChinh As New List(Of String) From {stt.ToString(), MaHieu_dt(maHieuIndex), NoiDung_dt(maHieuIndex), DonVi_dt(maHieuIndex)}
        Dim detail As New List(Of List(Of String))
        Dim tongKL As Double = 0
        ' stt is ByRef. Only the main row gets a number, and the caller's counter moves by one per
        ' call. An empty dsMong still adds a main row with total 0 and no detail rows.
        stt += 1

        For Each item As T In dsMong
            Dim colPhu As New List(Of String)
            ' getKhoiLuong is called twice per item, once for the text and once for the total. The
            ' delegate must return the same value both times. The total adds raw values, not the
            ' text shown in the row.
            colPhu.Add("") : colPhu.Add("") : colPhu.Add(getTen(item) & ": " & getDienGiai(item) & " = " & Draws.ToStr(getKhoiLuong(item), 2))
            colPhu.Add("") : colPhu.Add("") : tongKL += getKhoiLuong(item)
            colPhu.Add("") : colPhu.Add("")
            colPhu.AddRange(getCotPhu(item))
            detail.Add(colPhu)
        Next

        strChinh.Add(Draws.ToStr(tongKL, 2))
        ' The "#,###" format turns 0 into an empty string, so a zero price or amount leaves the
        ' cell blank, and TinhTongCong then skips that row.
        strChinh.Add(DonGia_dt(maHieuIndex).ToString("#,###"))
        strChinh.Add((DonGia_dt(maHieuIndex) * tongKL).ToString("#,###"))
        strs.Add(strChinh)
        strs.AddRange(detail)
        ' Each detail row is 7 fixed cells plus the getCotPhu cells. Dropping the last 5 and
        ' joining gives the description alone when getCotPhu returns 1 to 5 cells. It gives an
        ' empty text when it returns none, because only the two leading blanks survive. With 6 or
        ' more, the extra cells before the last five follow the description.
        TaiFileDinhMuc.UpdateDM(DKL(dklIndex), tongKL, hangMuc, detail.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
    End Sub
    ''' <summary>
    ''' Tính tổng cộng theo cột thứ 7 (Index = 6) từ dòng 1 đến cuối
    ''' </summary>
    Function TinhTongCong(ByVal strs As List(Of List(Of String))) As Double
        Dim tong As Double = 0
        For Each row As List(Of String) In strs.Skip(1)
            ' Detail rows carry "" at index 6, so only main rows with an amount are added. Skip(1)
            ' leaves out the first row. CDbl reads the "#,###" text using the current culture's
            ' group separator.
            If row.Count >= 7 AndAlso row(6) <> "" Then
                tong += CDbl(row(6))  ' Cột thứ 7 (Index = 6)
            End If
        Next
        Return tong
    End Function
    Function TaoDataTable(ByVal strs As List(Of List(Of String))) As System.Data.DataTable
        Dim dt As New System.Data.DataTable()

        ' Danh sách tên cột (12 cột)
        Dim colNames As String() = {"STT", "MaHieu", "NoiDung", "DonVi", "Cong", "DonGia", "ThanhTien", "TenCK", "SoLuong", "Dai", "Rong", "Cao"}

        For Each colName As String In colNames
            dt.Columns.Add(colName, GetType(String))
        Next

        For Each row As List(Of String) In strs
            Dim dtRow As System.Data.DataRow = dt.NewRow()

            ' Cells past the 12th are dropped; shorter rows leave the remaining columns DBNull.
            For i As Integer = 0 To Math.Min(row.Count, dt.Columns.Count) - 1
                dtRow(i) = row(i)
            Next

            dt.Rows.Add(dtRow)
        Next

        Return dt
    End Function


    ''' <summary>
    ''' Generic - Thêm hạng mục (ô + cột phụ dạng bảng Ao/Cao) vào strs, đồng thời cập nhật đơn giá Định Mức.
    ''' Thay thế 5 function ThemOTrongX_ThanhStrsCao và 1 function ThemMongBangThanhStrsa.
    ''' Dành cho các kết cấu có chiều cao dốc thay đổi theo tim 
    ''' </summary>
    Public Sub ThemHangMucBang(ByVal strs As List(Of List(Of String)), ByRef stt As Integer,
                          ByVal dklIndex As Integer, ByVal MaHieu_dt As List(Of String),
                          ByVal NoiDung_dt As List(Of String), ByVal DonVi_dt As List(Of String),
                          ByVal DonGia_dt As List(Of Double), ByVal DKL As List(Of DuToan.DinhMuc),
                          ByVal wpfs As List(Of Mat_Bang_Dam.MongBang),
                          ByVal getGiaTri As Func(Of Mat_Bang_Dam.MongBang, Double),  ' hoặc getKhoiLuong
                          ByVal getDienGiai As Func(Of Mat_Bang_Dam.MongBang, Double, String),
                          ByVal getCotPhu As Func(Of Mat_Bang_Dam.MongBang, List(Of String)),
                          ByVal hangMuc As String, ByVal klprec As String)
        ' One index, dklIndex, picks both the code/name/unit/price entries and the DKL norm, so
        ' those lists must share the same order.
        Dim strChinh As New List(Of String) From {stt.ToString(), MaHieu_dt(dklIndex), NoiDung_dt(dklIndex), DonVi_dt(dklIndex)}
        Dim detail As New List(Of List(Of String))
        Dim klChinh As Double = 0
        stt += 1
        For idx As Integer = 0 To wpfs.Count - 1
            Dim item = wpfs(idx)
            Dim giaTri = getGiaTri.Invoke(item)
            Dim strCPhu As New List(Of String)
            strCPhu.Add("") : strCPhu.Add("") : strCPhu.Add(getDienGiai.Invoke(item, giaTri))
            ' Each value is formatted with klprec and parsed back before summing, so the total
            ' matches the shown detail values. With "0.00", 1.004 + 1.004 adds as 1.00 + 1.00 =
            ' 2.00, not 2.008. klprec must produce text that CDbl can read back in the current
            ' culture.
            strCPhu.Add("") : strCPhu.Add("") : klChinh += CDbl(giaTri.ToString(klprec))
            strCPhu.Add("") : strCPhu.Add("")
            strCPhu.AddRange(getCotPhu.Invoke(item))
            detail.Add(strCPhu)
        Next
        strChinh.Add(Draws.ToStr(klChinh, 2))
        strChinh.Add(DonGia_dt(dklIndex).ToString("#,###"))
        strChinh.Add((DonGia_dt(dklIndex) * klChinh).ToString("#,###"))
        ' The main row is padded to 12 cells to match TaoDataTable. ThemHangMuc's main rows stop
        ' at 7 cells, and TaoDataTable leaves their remaining columns DBNull.
        strChinh.AddRange({"", "", "", "", ""})
        strs.Add(strChinh)
        strs.AddRange(detail)
        ' Same text rule as in ThemHangMuc: the description alone for 1 to 5 extra cells, empty
        ' for none.
        TaiFileDinhMuc.UpdateDM(DKL(dklIndex), klChinh, hangMuc, detail.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
    End Sub
#End Region

#Region "Xử lý khối lượng - Thống kê"
    Sub Xuat_tl_excel_WPF(ByVal DataGRD As DataGrid)

        Const sProgId As String = "Excel.Application"

        Dim view As DataView = TryCast(DataGRD.ItemsSource, DataView)
        ' A source that is not a DataView, or an empty one, returns without any message.
        If view Is Nothing OrElse view.Count = 0 Then Return

        ' With throwOnError True, GetTypeFromProgID throws when the ProgID is not registered.
        Dim classType = Type.GetTypeFromProgID(sProgId, True)

        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' A running Excel instance is reused and gets a new workbook. Otherwise a new instance
            ' starts, hidden until Visible is set at the end.
            app = Marshal2.GetActiveObject(sProgId)
        Catch
            app = CType(Activator.CreateInstance(classType, True), Microsoft.Office.Interop.Excel.Application)
        End Try

        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Return
        End If

        ' Screen updating and alerts stay off during the cell-by-cell writes and are switched back
        ' only at the end of the method.
        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missing As Object = System.Reflection.Missing.Value
        Dim wb As Microsoft.Office.Interop.Excel.Workbook = app.Workbooks.Add(missing)

        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)

        '----------
        Dim rowIdx As Integer = 1
        Dim colCount As Integer = view.Table.Columns.Count
        ' No column-name row is written, so data starts at row 1.
        For Each drv As DataRowView In view
            Dim j As Integer = 1
            For i As Integer = 0 To colCount - 1
                ' Math.Min(Increment(j), j - 1) yields the value j had before the increment, so
                ' cells land in columns 1, 2, 3 … in step with i, and j restarts at 1 for every
                ' row.
                ws.Cells(rowIdx, Math.Min(System.Threading.Interlocked.Increment(j), j - 1)).Value2 = If(drv.Row(i) IsNot Nothing AndAlso drv.Row(i) IsNot DBNull.Value, drv.Row(i).ToString(), "")
            Next
            rowIdx += 1
        Next

        Dim lastDataRow As Integer = view.Count
        ' Borders and widths cover a fixed 12 columns and view.Count rows, whatever colCount is.
        Dim tableRange As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(1, 1), ws.Cells(lastDataRow, 12))

        ' 1. Viền cho toàn bộ bảng (Kẻ khung)
        Draws.BorderAll(tableRange)

        ' 2. Tùy chỉnh độ rộng cột và canh giữa
        With tableRange
            ' Cột 1
            .Columns(1).ColumnWidth = 8
            .Columns(1).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Columns(1).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 2
            .Columns(2).ColumnWidth = 10
            .Columns(2).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Columns(2).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 3
            .Columns(3).AutoFit()
            ' AutoFit width plus 5, capped at 100.
            .Columns(3).ColumnWidth = Math.Min(100, .Columns(3).ColumnWidth + 5)
            .Columns(3).Cells.WrapText = True
            .Columns(3).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 4
            .Columns(4).ColumnWidth = 15
            .Columns(4).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Columns(4).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 5 đến Cột 7
            .Columns(5).ColumnWidth = 15
            .Columns(5).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            .Columns(6).ColumnWidth = 15
            .Columns(6).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            .Columns(7).ColumnWidth = 15
            .Columns(7).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 8
            .Columns(8).ColumnWidth = 20
            .Columns(8).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Cột 9 đến Cột 12
            .Columns(9).ColumnWidth = 10
            .Columns(9).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            .Columns(10).ColumnWidth = 10
            .Columns(10).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            .Columns(11).ColumnWidth = 10
            .Columns(11).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            .Columns(12).ColumnWidth = 10
            .Columns(12).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter ' Canh giữa dọc

            ' Tự động điều chỉnh độ cao của các dòng
            tableRange.Rows.AutoFit()
        End With

        ' --- Chỉ định Font Bold cho tiêu đề ---

        ' Đặt tableRange cho hàng tiêu đề duy nhất
        tableRange = ws.Range(ws.Cells(1, 1), ws.Cells(1, 12))

        With tableRange
            .Cells.Font.Bold = True
            .Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        End With


        ' Restore app settings & show workbook
        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub

    Sub XuatExcelDataGrid(ByVal DataGRD As DataGrid, Optional ByVal sheetName As String = "Sheet1")

        Const sProgId As String = "Excel.Application"

        Dim view As DataView = TryCast(DataGRD.ItemsSource, DataView)
        If view Is Nothing OrElse view.Count = 0 Then Return

        Dim classType = Type.GetTypeFromProgID(sProgId, True)

        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            app = Marshal2.GetActiveObject(sProgId)
        Catch
            app = CType(Activator.CreateInstance(classType, True), Microsoft.Office.Interop.Excel.Application)
        End Try

        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Return
        End If

        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missing As Object = System.Reflection.Missing.Value
        Dim wb As Microsoft.Office.Interop.Excel.Workbook = app.Workbooks.Add(missing)

        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
        ' Excel rejects sheet names over 31 characters or containing : \ / ? * [ ], so this
        ' assignment throws for such names.
        ws.Name = sheetName

        ' Ghi tiêu đề
        Dim colCount As Integer = view.Table.Columns.Count
        For i As Integer = 0 To colCount - 1
            ws.Cells(1, i + 1).Value2 = view.Table.Columns(i).ColumnName
        Next

        ' Ghi dữ liệu
        Dim rowIdx As Integer = 2
        For Each drv As DataRowView In view
            For i As Integer = 0 To colCount - 1
                ws.Cells(rowIdx, i + 1).Value2 = If(drv.Row(i) IsNot Nothing AndAlso drv.Row(i) IsNot DBNull.Value, drv.Row(i).ToString(), "")
            Next
            rowIdx += 1
        Next

        ' Kẻ viền toàn bộ vùng dữ liệu (header + data)
        Dim lastDataRow As Integer = view.Count + 1
        Dim tableRange As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(1, 1), ws.Cells(lastDataRow, colCount))
        Draws.BorderAll(tableRange)

        ' Header: Bold, canh giữa, nền xám
        Dim headerRange As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(1, 1), ws.Cells(1, colCount))
        headerRange.Cells.Font.Bold = True
        headerRange.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ' Interior.Color takes an OLE (BGR) value; ToOle converts the RGB colour.
        headerRange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(208, 208, 208))

        ' Tự động giãn cột
        For i As Integer = 1 To colCount
            tableRange.Columns(i).AutoFit()
            Dim w As Double = CDbl(tableRange.Columns(i).ColumnWidth)
            ' AutoFit width plus 2, kept within 10..60.
            tableRange.Columns(i).ColumnWidth = Math.Max(10, Math.Min(60, w + 2))
            tableRange.Columns(i).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Next

        tableRange.Rows.AutoFit()

        ' Khôi phục app
        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub

    ''' <summary>
    ''' Copy DataTable/DataGrid ra Clipboard theo định dạng TSV (Tab-Separated Values)
    ''' user có thể Ctrl+V paste thẳng vào Excel ô bất kỳ
    ''' </summary>
    Sub CopyDataGridToClipboard(ByVal DataGRD As DataGrid)
        Dim view As DataView = TryCast(DataGRD.ItemsSource, DataView)
        If view Is Nothing OrElse view.Count = 0 Then Return

        Dim colCount As Integer = view.Table.Columns.Count
        Dim lines As New List(Of String)

        ' Header
        Dim headers As New List(Of String)
        For i As Integer = 0 To colCount - 1
            headers.Add(view.Table.Columns(i).ColumnName)
        Next
        lines.Add(String.Join(vbTab, headers))

        ' Data
        For Each drv As DataRowView In view
            Dim fields As New List(Of String)
            For i As Integer = 0 To colCount - 1
                fields.Add(If(drv.Row(i) IsNot Nothing AndAlso drv.Row(i) IsNot DBNull.Value, drv.Row(i).ToString(), ""))
            Next
            lines.Add(String.Join(vbTab, fields))
        Next

        ' Excel splits a pasted block into rows on line feeds and into cells on tabs. The first
        ' line holds the DataTable column names.
        System.Windows.Clipboard.SetText(String.Join(vbLf, lines))
        System.Windows.MessageBox.Show("Đã Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste!", "Thông báo!")
    End Sub

    ''' <summary>
    ''' Xuất bảng tổng hợp khối lượng ra Excel với nhiều Sheet + Công thức VLOOKUP
    ''' • Sheet "Khối lượng": dữ liệu dtTongHop, cột Đơn giá là công thức VLOOKUP, Thành tiền = Đơn giá * Cộng
    ''' • Sheet "Giá vật tư": dữ liệu dtBangGia
    ''' • Sheet "Định mức": dữ liệu từ TaiFileDinhMuc
    ''' • Sheet "VL-NC-M": dữ liệu dtVLNCM
    ''' • VLOOKUP tra cứu trên cột Mã hiệu
    ''' </summary>
    ''' <param name="dtTongHop">DataTable bảng tổng hợp khối lượng (đã có cột Đơn giá rỗng)</param>
    ''' <param name="dtVLNCM">DataTable Vật liệu – Nhân công – Máy</param>
    ''' <param name="dtBangGia">DataTable Giá vật tư</param>
    ''' <param name="updateProgress">Callback cập nhật phần trăm tiến trình</param>
    Sub XuatExcelTongHop(ByVal dtTongHop As System.Data.DataTable, ByVal dtVLNCM As System.Data.DataTable, ByVal dtBangGia As System.Data.DataTable, Optional ByVal updateProgress As Action(Of String, Integer) = Nothing)
        Const sProgId As String = "Excel.Application"

        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then
            System.Windows.MessageBox.Show("Chưa có dữ liệu khối lượng!", "Thông báo")
            Return
        End If

        Dim classType = Type.GetTypeFromProgID(sProgId, True)
        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            app = Marshal2.GetActiveObject(sProgId)
        Catch
            app = CType(Activator.CreateInstance(classType, True), Microsoft.Office.Interop.Excel.Application)
        End Try

        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Return
        End If

        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missing As Object = System.Reflection.Missing.Value
        Dim wb As Microsoft.Office.Interop.Excel.Workbook = app.Workbooks.Add(missing)

        ' --- Sheet 1: VL- NC - M ---
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: VL-NC-M...", 25)
        Dim wsVLNCM As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
        wsVLNCM.Name = "VL-NC-M"
        If dtVLNCM IsNot Nothing AndAlso dtVLNCM.Rows.Count > 0 Then
            GhiDataTableRaSheet(wsVLNCM, dtVLNCM, "TỔNG HỢP VẬT LIỆU - NHÂN CÔNG - MÁY")
        End If

        ' --- Sheet 2: Giá vật tư ---
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Giá vật tư...", 40)
        ' Worksheets.Add takes Before as its first argument, so each new sheet goes in front of
        ' the previous one. The final tab order is Khối lượng, Định mức, Giá vật tư, VL-NC-M.
        Dim wsGiaVatTu As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets.Add(wsVLNCM, missing, missing, missing), Microsoft.Office.Interop.Excel.Worksheet)
        wsGiaVatTu.Name = "Giá vật tư"
        If dtBangGia IsNot Nothing AndAlso dtBangGia.Rows.Count > 0 Then
            GhiDataTableRaSheet(wsGiaVatTu, dtBangGia, "BẢNG GIÁ VẬT TƯ - NHÂN CÔNG - MÁY")
        End If

        ' --- Sheet 3: Định mức ---
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Định mức...", 55)
        ' The "Giá vật tư" sheet is created and named before GhiSheetDinhMuc writes formulas that
        ' point at it.
        Dim wsDinhMuc As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets.Add(wsGiaVatTu, missing, missing, missing), Microsoft.Office.Interop.Excel.Worksheet)
        wsDinhMuc.Name = "Định mức"
        GhiSheetDinhMuc(wsDinhMuc, Nothing)

        ' --- Sheet 4: Khối lượng ---
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Khối lượng...", 65)
        Dim wsKL As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(wb.Worksheets.Add(wsDinhMuc, missing, missing, missing), Microsoft.Office.Interop.Excel.Worksheet)
        wsKL.Name = "Khối lượng"
        GhiDataTableRaSheet(wsKL, dtTongHop, "BẢNG TỔNG HỢP KHỐI LƯỢNG DỰ ÁN")


        ' ═══════════════════════════════════════════════════════════
        ' TẠO CÔNG THỨC VLOOKUP
        ' ═══════════════════════════════════════════════════════════

        Dim startDataRow As Integer = 3 ' Bắt đầu từ hàng 3 (title + header chiếm hàng 1-2)
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang tạo liên kết VLOOKUP...", 75)

        ' Sheet Khối lượng: cột đơn giá + thành tiền (động theo DataTable columns, đánh số từ 1)
        Dim colIdxMaHieu As Integer = dtTongHop.Columns.IndexOf("MaHieu") + 1
        Dim colIdxDonGia As Integer = dtTongHop.Columns.IndexOf("DonGia") + 1
        Dim colIdxThanhTien As Integer = dtTongHop.Columns.IndexOf("ThanhTien") + 1
        Dim colIdxCong As Integer = dtTongHop.Columns.IndexOf("Cong") + 1

        ' === VLOOKUP từ sheet Định mức ===
        ' Định mức: range B3:L<last>, cột 11 của range = cột L
        Dim lastRowNC As Integer = wsDinhMuc.UsedRange.Rows.Count + wsDinhMuc.UsedRange.Row - 1
        Dim vlookupRangeDM As String = $"'Định mức'!B3:L{lastRowNC}"
        ' Column 1 of B:L is B, holding parent-row codes, and column 11 is L, the parent's SUM of
        ' its children's amounts. Child codes sit in column E, so only parent rows can match. A
        ' duplicated code returns the first parent.
        Dim vlookupColDonGiaDM As Integer = 11 ' Cột L trong range B:L

        If colIdxMaHieu > 0 AndAlso colIdxDonGia > 0 Then
            ' The loop covers exactly the data rows. The total row below keeps the fixed sum
            ' GhiDataTableRaSheet computed from the DataTable text, so it does not follow these
            ' formulas.
            For rowIdx As Integer = startDataRow To dtTongHop.Rows.Count + startDataRow - 1
                Dim cellMaHieu As Object = wsKL.Cells(rowIdx, colIdxMaHieu)
                ' Rows with a blank code keep the text written from the table and get no formula.
                If cellMaHieu.Value IsNot Nothing AndAlso cellMaHieu.Value.ToString().Trim() <> "" Then
                    Dim colMaHieu As String = ColLetter(colIdxMaHieu)

                    ' Đơn giá = VLOOKUP(Mã hiệu, Định mức!B3:L<last>, 11, FALSE)
                    wsKL.Cells(rowIdx, colIdxDonGia).Formula =
                        $"=IFERROR(VLOOKUP({colMaHieu}{rowIdx},{vlookupRangeDM},{vlookupColDonGiaDM},FALSE),"""")"

                    ' Thành tiền = Đơn giá * Cộng
                    If colIdxThanhTien > 0 AndAlso colIdxCong > 0 Then
                        wsKL.Cells(rowIdx, colIdxThanhTien).Formula =
                            $"={ColLetter(colIdxDonGia)}{rowIdx}*{ColLetter(colIdxCong)}{rowIdx}"
                    End If
                End If
            Next
        End If

        ' === VLOOKUP cho sheet VL-NC-M từ sheet Giá vật tư ===
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang tạo liên kết VL-NC-M...", 85)
        If dtVLNCM IsNot Nothing AndAlso dtVLNCM.Rows.Count > 0 AndAlso dtBangGia IsNot Nothing AndAlso dtBangGia.Rows.Count > 0 Then
            Dim colIdxMaHieu2 As Integer = dtVLNCM.Columns.IndexOf("MaHieu") + 1
            Dim colIdxDonGia2 As Integer = dtVLNCM.Columns.IndexOf("DonGia") + 1
            Dim colIdxThanhTien2 As Integer = dtVLNCM.Columns.IndexOf("ThanhTien") + 1
            Dim colIdxKhoiLuong2 As Integer = dtVLNCM.Columns.IndexOf("KhoiLuong") + 1

            ' Cột của bảng giá (MaHieu, GiaThang)
            Dim colIdxMaHieuGia As Integer = dtBangGia.Columns.IndexOf("MaHieu") + 1
            Dim colIdxGiaThang As Integer = dtBangGia.Columns.IndexOf("GiaThang") + 1
            ' Title and header take rows 1-2, so 50 price rows occupy rows 3 to 52.
            Dim lastRowGia As Integer = dtBangGia.Rows.Count + 2 ' title + header = 2 rows

            If colIdxMaHieu2 > 0 AndAlso colIdxDonGia2 > 0 Then
                ' Range VLOOKUP cho sheet "Giá vật tư"
                ' MaHieu tại colIdxMaHieuGia, GiaThang tại colIdxGiaThang
                Dim vlookupRangeGia As String = $"'Giá vật tư'!{ColLetter(colIdxMaHieuGia)}3:{ColLetter(colIdxGiaThang)}{lastRowGia}"
                Dim vlookupColDonGia As Integer = colIdxGiaThang - colIdxMaHieuGia + 1 ' Col relative position in the range

                For rowIdx As Integer = startDataRow To dtVLNCM.Rows.Count + startDataRow - 1
                    Dim cellMaHieu2 As Object = wsVLNCM.Cells(rowIdx, colIdxMaHieu2)
                    If cellMaHieu2.Value IsNot Nothing AndAlso cellMaHieu2.Value.ToString().Trim() <> "" Then
                        Dim colMaHieu2 As String = ColLetter(colIdxMaHieu2)

                        ' Đơn giá
                        wsVLNCM.Cells(rowIdx, colIdxDonGia2).Formula =
                            $"=IFERROR(VLOOKUP({colMaHieu2}{rowIdx},{vlookupRangeGia},{vlookupColDonGia},FALSE),"""")"

                        ' Thành tiền
                        If colIdxThanhTien2 > 0 AndAlso colIdxKhoiLuong2 > 0 Then
                            wsVLNCM.Cells(rowIdx, colIdxThanhTien2).Formula =
                                $"={ColLetter(colIdxDonGia2)}{rowIdx}*{ColLetter(colIdxKhoiLuong2)}{rowIdx}"
                        End If
                    End If
                Next
            End If
        End If

        ' Format chi tiết (căn chỉnh, độ rộng, number format cho từng sheet)
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang format chi tiết...", 92)

        ' ═══ Format Sheet Khối lượng (wsKL) ═══
        wsKL.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ' Cột A
        wsKL.Columns("A").ColumnWidth = 8
        ' Column letters follow the 12-column order of TaoDataTable: A STT, C NoiDung, E Cong, F
        ' DonGia, G ThanhTien, I-L SoLuong to Cao.
        wsKL.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ' Cột C
        wsKL.Columns("C").ColumnWidth = 80
        wsKL.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        wsKL.Columns("C").WrapText = True
        ' Cột D
        wsKL.Columns("D").ColumnWidth = 8
        wsKL.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ' Cột E - căn phải
        wsKL.Columns("E").ColumnWidth = 12
        wsKL.Columns("E").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("E").NumberFormat = "#,##0.00"
        ' Cột F - căn phải
        wsKL.Columns("F").ColumnWidth = 12
        wsKL.Columns("F").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("F").NumberFormat = "#,##0"
        ' Cột G - căn phải
        wsKL.Columns("G").ColumnWidth = 12
        wsKL.Columns("G").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("G").NumberFormat = "#,##0"
        ' Cột H - canh giữa
        wsKL.Columns("H").ColumnWidth = 12
        wsKL.Columns("H").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ' Cột I
        wsKL.Columns("I").ColumnWidth = 8
        wsKL.Columns("I").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("I").NumberFormat = "#,##0"
        ' Cột J
        wsKL.Columns("J").ColumnWidth = 8
        wsKL.Columns("J").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("J").NumberFormat = "#,##0"
        ' Cột K
        wsKL.Columns("K").ColumnWidth = 8
        wsKL.Columns("K").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("K").NumberFormat = "#,##0"
        ' Cột L
        wsKL.Columns("L").ColumnWidth = 8
        wsKL.Columns("L").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        wsKL.Columns("L").NumberFormat = "#,##0"

        ' === Căn chỉnh sheet Định mức ===
        wsDinhMuc.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        wsDinhMuc.Columns("A").ColumnWidth = 8
        wsDinhMuc.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        wsDinhMuc.Columns("C").ColumnWidth = 50
        wsDinhMuc.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        wsDinhMuc.Columns("C").WrapText = True
        wsDinhMuc.Columns("D").ColumnWidth = 8
        wsDinhMuc.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        wsDinhMuc.Columns("E").ColumnWidth = 8
        wsDinhMuc.Columns("E").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

        ' === Căn chỉnh sheet Giá vật tư & VL-NC-M ===
        wsGiaVatTu.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        wsVLNCM.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        wsVLNCM.Columns("A").ColumnWidth = 8
        wsVLNCM.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        wsVLNCM.Columns("C").ColumnWidth = 50
        wsVLNCM.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        wsVLNCM.Columns("C").WrapText = True
        wsVLNCM.Columns("D").ColumnWidth = 8
        wsVLNCM.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter


        ' Kích hoạt sheet "Khối lượng" làm sheet mặc định
        wsKL.Activate()

        ' Restore app
        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub

    ''' <summary>
    ''' Convert column number (1-based) to Excel column letter(s), e.g. 1 → A, 27 → AA
    ''' </summary>
    Private Function ColLetter(ByVal colNum As Integer) As String
        ' Subtracting 1 before each Mod gives base 26 with no zero digit. For 28: 27 Mod 26 = 1
        ' gives "B", then 27 \ 26 = 1 becomes 0, giving "A", so the result is "AB". Zero or
        ' negative input returns "".
        Dim result As String = ""
        Do While colNum > 0
            colNum -= 1
            result = Chr(65 + (colNum Mod 26)) & result
            colNum \= 26
        Loop
        Return result
    End Function

    ''' <summary>
    ''' Ghi DataTable ra worksheet có format bảng: title, màu header, bold, border, dòng tổng, auto-fit
    ''' </summary>
    Private Sub GhiDataTableRaSheet(ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal dt As System.Data.DataTable, Optional ByVal title As String = "")
        ' The title, merged across all columns, goes on row 1 only when given, with the header
        ' below it and the data after that. A total row follows when ThanhTien, KhoiLuong or Cong
        ' exists.
        Dim totalCols = dt.Columns.Count
        Dim totalRows = dt.Rows.Count
        Dim headerRow = 1

        ' Tiêu đề bảng (Row 1)
        If Not String.IsNullOrEmpty(title) Then
            ws.Cells(1, 1).Value2 = title
            Dim titleRange = ws.Range(ws.Cells(1, 1), ws.Cells(1, totalCols))
            titleRange.Merge()
            titleRange.Font.Bold = True
            titleRange.Font.Size = 14
            titleRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            titleRange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(43, 87, 151))
            titleRange.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.White)
            titleRange.RowHeight = 30
            headerRow = 2
        End If

        ' Header row — chuyển từ tên cột sang tên tiếng Việt
        Dim cChineseHeaders = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"STT", "STT"},
            {"MaHieu", "Mã hiệu"},
            {"NoiDung", "Nội dung"},
            {"DonVi", "Đơn vị"},
            {"Cong", "Cộng"},
            {"DonGia", "Đơn giá"},
            {"ThanhTien", "Thành tiền"},
            {"TenCK", "Tên CK"},
            {"SoLuong", "Số lượng"},
            {"Dai", "Dài"},
            {"Rong", "Rộng"},
            {"Cao", "Cao"},
            {"KhoiLuong", "Khối lượng"},
            {"TenVatTu", "Tên vật tư"},
            {"GiaGoc", "Giá gốc"},
            {"GiaThang", "Giá tháng"},
            {"Loai", "Loại"},
            {"TenCongViec", "Tên công việc"}
        }
        ' Header and data go through 2-D object arrays, so each block is a single Range.Value2
        ' assignment instead of one COM call per cell.
        Dim headerData(0, totalCols - 1) As Object
        For i As Integer = 0 To totalCols - 1
            Dim origName = dt.Columns(i).ColumnName
            ' The lookup ignores case; column names not in the map are written as they are.
            headerData(0, i) = If(cChineseHeaders.ContainsKey(origName), cChineseHeaders(origName), origName)
        Next
        ws.Range(ws.Cells(headerRow, 1), ws.Cells(headerRow, totalCols)).Value2 = headerData

        Dim hdrRange = ws.Range(ws.Cells(headerRow, 1), ws.Cells(headerRow, totalCols))
        hdrRange.Cells.Font.Bold = True
        hdrRange.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        hdrRange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(208, 208, 208))

        ' Tìm cột số để tính tổng (ThanhTien, KhoiLuong, Cong)
        Dim numericCols = {"ThanhTien", "KhoiLuong", "Cong"}
        Dim colIdxMap As New List(Of Integer)
        Dim sumList As New Dictionary(Of Integer, Double)
        For Each colName In numericCols
            Dim idx = dt.Columns.IndexOf(colName)
            If idx >= 0 Then
                colIdxMap.Add(idx)
                sumList(idx) = 0
            End If
        Next

        ' Ghi data + tính tổng phát sinh trong khi ghi
        Dim dataArr(totalRows - 1, totalCols - 1) As Object
        For i As Integer = 0 To totalRows - 1
            Dim dr = dt.Rows(i)
            For j As Integer = 0 To totalCols - 1
                Dim val = If(dr(j) IsNot Nothing AndAlso dr(j) IsNot DBNull.Value, dr(j).ToString(), "")
                dataArr(i, j) = val
                ' Tính tổng phát sinh
                If colIdxMap.Contains(j) Then
                    Dim dVal As Double = 0
                    ' Commas are stripped before parsing, so "1,234,567" from "#,###" formatting
                    ' adds as 1234567. Text that still fails to parse adds nothing.
                    If Double.TryParse(val.ToString().Replace(",", ""), dVal) Then
                        sumList(j) += dVal
                    End If
                End If
            Next
        Next

        Dim firstDataRow = headerRow + 1
        Dim lastDataRow = firstDataRow + totalRows - 1
        ws.Range(ws.Cells(firstDataRow, 1), ws.Cells(lastDataRow, totalCols)).Value2 = dataArr

        ' Ghi dòng tổng ngay dưới data
        Dim hasSum As Boolean = colIdxMap.Count > 0
        Dim sumRow = lastDataRow + 1
        If hasSum Then
            ws.Cells(sumRow, 1).Value2 = "TỔNG CỘNG"
            For Each colIdx In colIdxMap
                ws.Cells(sumRow, colIdx + 1).Value2 = sumList(colIdx)
            Next
            Dim sumRange = ws.Range(ws.Cells(sumRow, 1), ws.Cells(sumRow, totalCols))
            sumRange.Font.Bold = True
            sumRange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(255, 243, 224))
            ' Totals show no decimals, so a Cong total of 12.5 displays as 13.
            sumRange.NumberFormat = "#,##0"

        End If

        ' Dòng cuối của bảng
        Dim finalLastRow = If(hasSum, sumRow, lastDataRow)

        ' Border toàn bộ vùng bảng (header + data + sum)
        Dim tblRange = ws.Range(ws.Cells(headerRow, 1), ws.Cells(finalLastRow, totalCols))
        Draws.BorderAll(tblRange)

        ' Auto-fit + giới hạn độ rộng cột + canh giữa dọc
        For i = 1 To totalCols
            tblRange.Columns(i).AutoFit()
            Dim w = CDbl(tblRange.Columns(i).ColumnWidth)
            ' AutoFit width plus 2, kept within 8..50: an AutoFit width of 60 becomes 50, one of 3
            ' becomes 8.
            tblRange.Columns(i).ColumnWidth = Math.Max(8, Math.Min(50, w + 2))
            tblRange.Columns(i).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Next
        tblRange.Rows.AutoFit()
    End Sub
    ''' <summary>
    ''' Ghi sheet "Định mức" đổ cả bảng công việc và VL-NC-M con từ:
    ''' - TaiFileDinhMuc.TaiFile: công việc, định mức, hệ số, loại
    ''' - TaiFileDinhMuc.TaiFileGiaThang: giá tháng
    ''' Cột L = "Thành tiền", làm nguồn VLOOKUP cho sheet "Khối lượng"
    ''' </summary>
    Private Sub GhiSheetDinhMuc(ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, Optional ByVal DGT As List(Of DuToan.DinhMuc) = Nothing)
        ' Layout: one bold parent row per work item (columns A-D, with L summing its children),
        ' one row per material, labour or machine entry in columns E-L, then a total row. Any
        ' exception is swallowed and leaves whatever was already written.
        Try
            ' Lấy dữ liệu định mức qua TaiFileDinhMuc.TaiFile
            Dim ListCV = TaiFileDinhMuc.TaiFile(Nothing)
            If ListCV Is Nothing OrElse ListCV.Count = 0 Then Exit Sub

            ' With no list passed, monthly prices come from TaiFileGiaThang.
            If DGT Is Nothing Then DGT = TaiFileDinhMuc.TaiFileGiaThang

            ' Dictionary MaHieu → GiaThang để tra cứu nhanh
            Dim dictGiaThang As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            For Each g In DGT
                ' The first entry per code wins, codes compare without case, and blank codes are
                ' ignored.
                If Not String.IsNullOrEmpty(g.MaHieu) AndAlso Not dictGiaThang.ContainsKey(g.MaHieu) Then
                    dictGiaThang(g.MaHieu) = g.GiaThang
                End If
            Next

            ' DGT.Count + 2 requires the 'Giá vật tư' sheet to have title and header on rows 1-2
            ' and one row per DGT entry.
            Dim lastRowGia As Integer = If(DGT IsNot Nothing, DGT.Count + 2, 1000)
            Dim parentRows As New List(Of Integer)
            ' Định nghĩa cột
            Dim headers() As String = {
            "STT", "Mã hiệu", "Tên công việc", "Đơn vị",
            "Mã VT/NC/M", "Tên VT/NC/M", "ĐV VT/NC/M",
            "Định mức", "Hệ số", "Loại", "Đơn giá", "Thành tiền"
        }

            ' ===== Tiêu đề sheet =====

            ws.Cells(1, 1).Value2 = "BẢNG ĐỊNH MỨC CHI TIẾT"
            Dim tblRange As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(1, 1), ws.Cells(1, headers.Length))
            tblRange.Merge()
            tblRange.Font.Bold = True
            tblRange.Font.Size = 14
            tblRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            tblRange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(43, 87, 151))
            tblRange.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.White)
            tblRange.RowHeight = 30
            ' ===== Header =====
            For col As Integer = 0 To headers.Length - 1
                ws.Cells(2, col + 1).Value2 = headers(col)
            Next

            ' ===== Data - Đổ cả bảng VL-NC-M =====
            Dim rowIdx As Integer = 3
            Dim stt As Integer = 0
            Dim tongGiaTri As Double = 0 ' Tổng giá trị
            For Each cv In ListCV
                ' Work items with no code are skipped together with their child rows.
                If String.IsNullOrEmpty(cv.MaHieu) Then Continue For
                stt += 1
                Dim currentColTinhTong As Integer = rowIdx
                ' ---- ghi công việc cha (chỉ MaHieu, TenCongViec, DonVi)
                ws.Cells(rowIdx, 1).Value2 = stt.ToString()
                ws.Cells(rowIdx, 2).Value2 = If(cv.MaHieu, "")
                ws.Cells(rowIdx, 3).Value2 = If(cv.TenCongViec, "")
                ws.Cells(rowIdx, 4).Value2 = If(cv.DonVi, "")
                rowIdx += 1

                ' ---- Ghi VL-NC-M con ----
                ' Định mức, Hệ số, Loại, Đơn giá, Thành tiền
                If cv.VLNCM IsNot Nothing AndAlso cv.VLNCM.Count > 0 Then
                    For Each vt In cv.VLNCM
                        ws.Cells(rowIdx, 5).Value2 = If(vt.MaHieu, "")
                        ws.Cells(rowIdx, 6).Value2 = If(vt.TenCongViec, "")
                        ws.Cells(rowIdx, 7).Value2 = If(vt.DonVi, "")
                        ws.Cells(rowIdx, 8).Value2 = vt.DM        ' Định mức
                        ws.Cells(rowIdx, 9).Value2 = vt.HeSo      ' Hệ số
                        Select Case vt.LoaiDinhMuc
                            Case LoaiDinhMuc.VL
                                ws.Cells(rowIdx, 10).Value2 = "VL"      ' Loại
                            Case LoaiDinhMuc.NC
                                ws.Cells(rowIdx, 10).Value2 = "NC"      ' Loại
                            Case LoaiDinhMuc.M
                                ws.Cells(rowIdx, 10).Value2 = "M"       ' Loại
                        End Select

                        ' ---- Cột Đơn giá + Thành tiền: công thức VLOOKUP từ sheet Giá vật tư ----
                        If Not String.IsNullOrEmpty(vt.MaHieu) Then
                            ' The fixed range B:F and column 5 require the price sheet to keep
                            ' MaHieu in column B and GiaThang in column F.
                            ws.Cells(rowIdx, 11).Formula =
                                $"=IFERROR(VLOOKUP(E{rowIdx},'Giá vật tư'!B3:F{lastRowGia},5,FALSE),"""")"
                        End If
                        ' A missing price leaves K as "", which makes the product an error that
                        ' IFERROR turns into 0. Example: 1.05 × 1 × 100,000 = 105,000.
                        ws.Cells(rowIdx, 12).Formula = $"=IFERROR(H{rowIdx}*I{rowIdx}*K{rowIdx},0)"


                        rowIdx += 1
                    Next

                End If
                If rowIdx > currentColTinhTong + 1 Then
                    ' Parent row 3 with children on rows 4-7 gets =SUM(L4:L7). A parent with no
                    ' children keeps L empty.
                    ws.Cells(currentColTinhTong, 12).Formula = $"=SUM(L{currentColTinhTong + 1}:L{rowIdx - 1})"
                End If

                parentRows.Add(currentColTinhTong)
                Dim rcv As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(currentColTinhTong, 1), ws.Cells(currentColTinhTong, headers.Length))
                rcv.Font.Bold = True
                rcv.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(227, 242, 253))

            Next

            ' ---- Dòng TỔNG CỘNG ----
            ws.Cells(rowIdx, 1).Value2 = "TỔNG CỘNG"
            ' Thành tiền (L) dòng tổng = tổng các dòng công việc cha
            If parentRows.Count > 0 Then
                ' Only parent rows are added, e.g. =SUM(L3,L8), because child amounts are already
                ' inside each parent's sum.
                Dim sumCols = String.Join(",", parentRows.Select(Function(r) $"L{r}"))
                ws.Cells(rowIdx, 12).Formula = $"=SUM({sumCols})"
            End If
            Dim rt As Microsoft.Office.Interop.Excel.Range = ws.Range(ws.Cells(rowIdx, 1), ws.Cells(rowIdx, headers.Length))
            rt.Font.Bold = True
            rt.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(255, 243, 224))
            Dim lastRowBorder As Integer = rowIdx

            Dim rb As Microsoft.Office.Interop.Excel.Range = ws.Range("A2", ws.Cells(lastRowBorder, headers.Length))
            ' The border runs from header row 2 down to the total row.
            Draws.BorderAll(rb)

            ' ===== Header (Hàng 2) =====
            Dim rh As Microsoft.Office.Interop.Excel.Range = ws.Range("A2", ws.Cells(2, headers.Length))
            rh.Cells.Font.Bold = True
            rh.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            rh.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(208, 208, 208))

            ' ===== Format số cột K/L =====
            ws.Columns("K").NumberFormat = "#,##0"
            ws.Columns("L").NumberFormat = "#,##0"

            ' ===== Auto-fit =====
            For i = 1 To headers.Length
                rb.Columns(i).AutoFit()
                Dim w As Double = CDbl(rb.Columns(i).ColumnWidth)
                rb.Columns(i).ColumnWidth = Math.Max(8, Math.Min(50, w + 2))
            Next
            rb.Rows.AutoFit()
        Catch ex As Exception
            ' Bỏ qua lỗi khi sheet rỗng hoặc dữ liệu null, không hiện popup
            Debug.WriteLine("GhiSheetDinhMuc: " & ex.Message)
        End Try
    End Sub
    Private Sub FormatNumberColumns(ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal dt As System.Data.DataTable)
        Dim numericCols() As String = {"DonGia", "ThanhTien", "KhoiLuong", "Cong", "GiaGoc", "GiaThang"}
        For Each colName In numericCols
            Dim idx = dt.Columns.IndexOf(colName)
            If idx >= 0 Then
                ' Columns are found by DataTable position, so the table must start at column A.
                ws.Columns(idx + 1).NumberFormat = "#,##0"
                ws.Columns(idx + 1).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            End If
        Next
    End Sub
#End Region

End Module
