' Builds quantity-estimate rows for a WPF DataGrid and exports grid data or whole tables to Excel
' through COM interop, or to the clipboard. ThemHangMuc and ThemHangMucBang each append one item
' row plus its detail rows to a shared List(Of List(Of String)). They also advance the caller's
' stt counter and pass the summed quantity to DuToan.TaiFileDinhMuc.UpdateDM. TinhTongCong and
' TaoDataTable then read that same list by fixed column positions. Each Excel export attaches to a
' running Excel or starts one, switches off screen updating and alerts while writing, and turns
' them back on before showing the window. XuatExcelTongHop builds a four-sheet workbook linked by
' VLOOKUP formulas, so its sheets must be filled in the order it uses.
Imports System.Data.OleDb
Imports System.IO
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Module mdll_TKL

    ''' <summary>
    ''' Thêm hàng MỤC vào danh sách strs và DinhMuc.
    ''' </summary>
    Public Sub ThemHangMuc(Of T)(strs As List(Of List(Of String)),
                             ByRef stt As Integer,
                             dklIndex As Integer,
                             maHieuIndex As Integer,
                             MaHieu_dt As List(Of String),
                             NoiDung_dt As List(Of String),
                             DonVi_dt As List(Of String),
                             DonGia_dt As List(Of Double),
                             DKL As List(Of DuToan.DinhMuc),
                             dsMong As List(Of T),
                             getTen As Func(Of T, String),
                             getDienGiai As Func(Of T, String),
                             getKhoiLuong As Func(Of T, Double),
                             getCotPhu As Func(Of T, List(Of String)),
                             hangMuc As String)

        ' The item row starts with the current stt and the code, name and unit at maHieuIndex.
        ' Quantity, unit price and amount are appended after the loop, giving seven cells in the
        ' positions TaoDataTable names STT through ThanhTien.
        Dim strMuc = New List(Of String) From {
            stt.ToString(),
            MaHieu_dt(maHieuIndex),
            NoiDung_dt(maHieuIndex),
            DonVi_dt(maHieuIndex)}

        Dim subList As New List(Of List(Of String))
        Dim totalKL As Double = 0
        ' stt is ByRef, so this increment lets consecutive calls number their item rows 1, 2, 3
        ' without the caller counting; detail rows carry no number.
        stt += 1
        For Each item In dsMong
            ' Each detail row keeps its first seven positions aligned with the item row, with the
            ' description at index 2 and blank quantity, price and amount, so TinhTongCong skips
            ' it. Cells from getCotPhu follow from index 7.
            Dim sub1 As New List(Of String)
            sub1.Add("")
            sub1.Add("")
            sub1.Add($"{getTen(item)}: {getDienGiai(item)} = {ToStr(getKhoiLuong(item), 2)}")
            sub1.Add("")
            sub1.Add("")
            ' The total adds the value returned by getKhoiLuong, not the formatted text put into
            ' the description, and getKhoiLuong is evaluated a second time here.
            totalKL += getKhoiLuong(item)
            sub1.Add("")
            sub1.Add("")
            sub1.AddRange(getCotPhu(item))
            subList.Add(sub1)
        Next
        strMuc.Add(ToStr(totalKL, 2))
        ' The "#,###" format adds group separators and writes zero as an empty string: 1234567
        ' becomes "1,234,567" under a comma-grouping culture, and 0 becomes "", which TinhTongCong
        ' then treats as a blank amount.
        strMuc.Add(DonGia_dt(maHieuIndex).ToString("#,###"))
        ' Amount is unit price times the summed quantity, e.g. 150000 × 2.5 = 375000, shown as
        ' "375,000".
        strMuc.Add((DonGia_dt(maHieuIndex) * totalKL).ToString("#,###"))
        ' The item row is added before its detail rows, so in the grid the total sits above its
        ' breakdown.
        strs.Add(strMuc)
        strs.AddRange(subList)
        ' Each detail row is reduced to the concatenation of all but its last five cells. With
        ' five cells from getCotPhu the row has twelve and the first seven are kept; only index 2
        ' is filled there, so the string is just the description.
        DuToan.TaiFileDinhMuc.UpdateDM(DKL(dklIndex), totalKL, hangMuc,
                                       subList.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
    End Sub

    ''' <summary>
    ''' Cộng Thành tiền (cột thứ 7) từ strs.
    ''' Bỏ qua dòng tiêu đề và các ô trống.
    ''' </summary>
    Public Function TinhTongCong(strs As List(Of List(Of String))) As Double
        ' Sums the ThanhTien text at index 6 of every row after the first, which is taken as the
        ' header. Detail rows and short rows fall out because their index 6 is empty or absent.
        Dim sum As Double = 0
        For Each sub1 In strs.Skip(1)
            'Bỏ qua các dòng thiếu cột hoặc có ô Thành tiền trống
            If sub1.Count >= 7 AndAlso sub1(6) <> "" Then
                ' CDbl reads the text under the current culture, the same culture whose group
                ' separators the "#,###" format wrote, so "375,000" reads back as 375000 there.
                sum += CDbl(sub1(6))
            End If
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Chuyển List of List(Of String) thành DataTable
    ''' </summary>
    Public Function TaoDataTable(strs As List(Of List(Of String))) As DataTable
        Dim dt As New DataTable

        ' Every column is typed String, so the grid shows the formatted text exactly as stored.
        ' These twelve names fix the meaning of positions 0 to 11 used by the row builders.
        Dim headers() = {"STT", "MaHieu", "NoiDung", "DonVi",
                         "Cong", "DonGia", "ThanhTien", "TenCK", "SoLuong", "Dai", "Rong", "Cao"}
        For Each h In headers
            dt.Columns.Add(h, GetType(String))
        Next

        For Each row In strs
            Dim dr As DataRow = dt.NewRow()
            ' Taking the smaller of row length and column count means seven-cell item rows leave
            ' the rest empty and cells beyond the twelfth are dropped, so rows of any length load
            ' without an index error.
            For i As Integer = 0 To Math.Min(row.Count, dt.Columns.Count) - 1
                dr(i) = row(i)
            Next
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Thêm hàng MỤC bảng (MongBang) vào danh sách strs và DinhMuc.
    ''' </summary>
    ''' <param name="strs">Danh sách chuỗi kết quả</param>
    ''' <param name="stt">Số thứ tự (tham chiếu)</param>
    ''' <param name="dklIndex">Vị trí trong DKL (cũng là index DonGia_dt)</param>
    ''' <param name="MaHieu_dt">Danh sách mã hiệu từ file định mức</param>
    ''' <param name="NoiDung_dt">Danh sách tên công việc từ file định mức</param>
    ''' <param name="DonVi_dt">Danh sách đơn vị từ file định mức</param>
    ''' <param name="DonGia_dt">Danh sách đơn giá</param>
    ''' <param name="DKL">Danh sách định mức</param>
    ''' <param name="wpfs">Danh sách phần tử loại MongBang</param>
    ''' <param name="getGiaTri">Hàm lấy giá trị khối lượng từ MongBang (ví dụ: Function(x) x.TheTichDo)</param>
    ''' <param name="getDienGiai">Hàm tạo diễn giải từ MongBang và giá trị (ví dụ: Function(x, v) $"{x.TenGoi}: DG = {ToStr(v,2)}")</param>
    ''' <param name="getCotPhu">Hàm lấy danh sách cột phụ từ MongBang (ví dụ: Function(x) x.CotPhu)</param>
    ''' <param name="hangMuc">Tên hạng mục</param>
    ''' <param name="klprec">Chuỗi định dạng chuyển kiểu số</param>
    Public Sub ThemHangMucBang(
        strs As List(Of List(Of String)),
        ByRef stt As Integer,
        dklIndex As Integer,
        MaHieu_dt As List(Of String),
        NoiDung_dt As List(Of String),
        DonVi_dt As List(Of String),
        DonGia_dt As List(Of Double),
        DKL As List(Of DuToan.DinhMuc),
        wpfs As List(Of Mat_Bang_Dam.MongBang),
        getGiaTri As Func(Of Mat_Bang_Dam.MongBang, Double),
        getDienGiai As Func(Of Mat_Bang_Dam.MongBang, Double, String),
        getCotPhu As Func(Of Mat_Bang_Dam.MongBang, List(Of String)),
        hangMuc As String,
        klprec As String)

        ' Unlike ThemHangMuc, the code, name, unit and price here all come from dklIndex, so the
        ' four _dt lists must line up with DKL.
        Dim strMuc = New List(Of String) From {
            stt.ToString(),
            MaHieu_dt(dklIndex),
            NoiDung_dt(dklIndex),
            DonVi_dt(dklIndex)}

        Dim subList As New List(Of List(Of String))
        Dim total As Double = 0
        stt += 1

        For i = 0 To wpfs.Count - 1
            Dim x = wpfs(i)
            ' giaTri is computed once per element and used for both the description and the total,
            ' so the two always agree.
            Dim giaTri = getGiaTri(x)
            Dim sub1 As New List(Of String)
            sub1.Add("") : sub1.Add("") : sub1.Add(getDienGiai(x, giaTri))
            sub1.Add("") : sub1.Add("")
            ' Each value is formatted with klprec and parsed back, so the total sums rounded
            ' figures. With klprec "0.00", two values of 1.234 add as 1.23 + 1.23 = 2.46 rather
            ' than 2.468. Both steps use the current culture.
            total += CDbl(giaTri.ToString(klprec))
            sub1.Add("") : sub1.Add("")
            sub1.AddRange(getCotPhu(x))
            subList.Add(sub1)
        Next

        strMuc.Add(ToStr(total, 2))
        strMuc.Add(DonGia_dt(dklIndex).ToString("#,###"))
        strMuc.Add((DonGia_dt(dklIndex) * total).ToString("#,###"))
        ' Five empty cells pad the item row to twelve, the same width as a detail row that carries
        ' five extra cells.
        strMuc.AddRange({"", "", "", "", ""})

        strs.Add(strMuc)
        strs.AddRange(subList)
        ' Uses the same reduction as ThemHangMuc: all but the last five cells of each detail row
        ' are joined into the text handed to UpdateDM.
        DuToan.TaiFileDinhMuc.UpdateDM(DKL(dklIndex), total, hangMuc, subList.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
    End Sub

    ' ====================================================================
    '  XUẤT EXCEL – BẢN CẢI TIẾN
    ' ====================================================================

    ''' <summary>
    ''' Xuất DataGrid WPF ra Excel
    ''' </summary>
    Public Sub Xuat_tl_excel_WPF(DataGRD As System.Windows.Controls.DataGrid)
        Dim ExcelApp As String = "Excel.Application"
        ' Only a DataView source is handled. Any other ItemsSource, or an empty view, makes the
        ' export return without touching Excel.
        Dim dv As DataView = TryCast(DataGRD.ItemsSource, DataView)
        If dv Is Nothing OrElse dv.Count = 0 Then Exit Sub
        ' The type is resolved first so that if attaching to a running Excel throws, a new
        ' instance can be created from it in the Catch.
        Dim tp As Type = sxCAD.Marshal2.GetTypeFromProgID(ExcelApp, True)
        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Attaching to a running Excel reuses the user's session. Any exception falls through
            ' to creating a new instance.
            app = CType(sxCAD.Marshal2.GetActiveObject(ExcelApp),
                        Microsoft.Office.Interop.Excel.Application)
        Catch
            app = CType(Activator.CreateInstance(tp, True),
                        Microsoft.Office.Interop.Excel.Application)
        End Try

        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        End If

        ' Screen updating and alerts stay off while cells are written one by one, and both are
        ' restored just before the window is made visible.
        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missingType As Object = Type.Missing
        Dim workbook = app.Workbooks.Add(missingType)
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = workbook.Worksheets(1)

        ' Data starts on row 1 with no separate header row, so the first DataView row ends up in
        ' the bold row formatted below.
        Dim xRow As Integer = 1
        Dim xNUM_COL = dv.Table.Columns.Count
        For Each dataView As DataRowView In dv
            Dim delta As Integer = 1
            For i = 0 To xNUM_COL - 1
                ' delta restarts at 1 for each row. For i = 0, Increment raises it to 2 and
                ' returns 2, then delta - 1 reads 1, so Math.Min picks 1. For i = 1 it picks 2.
                ' The column written is therefore i + 1.
                worksheet.Cells(xRow, Math.Min(Threading.Interlocked.Increment(delta), delta - 1)).Value2 =
                    If(dataView.Row.Item(i) IsNot Nothing AndAlso dataView.Row.Item(i) IsNot DBNull.Value,
                       dataView.Row.Item(i).ToString, "")
            Next
            xRow += 1
        Next

        Dim Totol_row As Integer = dv.Count
        ' Borders and formatting cover rows 1 to dv.Count and a fixed twelve columns, the width of
        ' the table TaoDataTable builds.
        Dim selrange = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(Totol_row, 12))
        BorderAll(selrange)

        selrange.Columns(1).ColumnWidth = 8
        selrange.Columns(1).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        selrange.Columns(1).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(2).ColumnWidth = 10
        selrange.Columns(2).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        selrange.Columns(2).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(3).AutoFit()
        ' Column 3 holds the long descriptions. It is auto-fitted, widened by 5, capped at 100 and
        ' wrapped, so longer text grows the row height instead.
        selrange.Columns(3).ColumnWidth = Math.Min(100, selrange.Columns(3).ColumnWidth + 5)
        selrange.Columns(3).Cells.WrapText = True
        selrange.Columns(3).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(4).ColumnWidth = 15
        selrange.Columns(4).Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        selrange.Columns(4).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(5).ColumnWidth = 15
        selrange.Columns(5).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(6).ColumnWidth = 15
        selrange.Columns(6).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(7).ColumnWidth = 15
        selrange.Columns(7).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(8).ColumnWidth = 20
        selrange.Columns(8).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(9).ColumnWidth = 10
        selrange.Columns(9).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(10).ColumnWidth = 10
        selrange.Columns(10).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(11).ColumnWidth = 10
        selrange.Columns(11).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        selrange.Columns(12).ColumnWidth = 10
        selrange.Columns(12).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        ' Row auto-fit runs after widths and wrapping are set, so wrapped rows get their final
        ' height.
        selrange.Rows.AutoFit()

        ' This export writes no separate header, so the first DataView row is styled as one.
        selrange = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(1, 12))
        selrange.Cells.Font.Bold = True
        selrange.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        selrange.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub
    ''' <summary>
    ''' Xuất DataGrid WPF ra Excel (phiên bản tổng quát - tự động cột)
    ''' </summary>
    Public Sub XuatExcelDataGrid(DataGRD As System.Windows.Controls.DataGrid, Optional sheetName As String = "Sheet1")
        Dim ExcelApp As String = "Excel.Application"
        Dim dv As DataView = TryCast(DataGRD.ItemsSource, DataView)
        If dv Is Nothing OrElse dv.Count = 0 Then Exit Sub

        Dim tp As Type = sxCAD.Marshal2.GetTypeFromProgID(ExcelApp, True)
        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            app = CType(sxCAD.Marshal2.GetActiveObject(ExcelApp),
                        Microsoft.Office.Interop.Excel.Application)
        Catch
            app = CType(Activator.CreateInstance(tp, True),
                        Microsoft.Office.Interop.Excel.Application)
        End Try

        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        End If

        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missingType As Object = Type.Missing
        Dim workbook = app.Workbooks.Add(missingType)
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = workbook.Worksheets(1)
        worksheet.Name = sheetName

        ' Ghi Header
        Dim numCols = dv.Table.Columns.Count
        ' Column names go to row 1 and data starts at row 2, so the formatted range spans dv.Count
        ' + 1 rows.
        For ci As Integer = 0 To numCols - 1
            worksheet.Cells(1, ci + 1).Value2 = dv.Table.Columns(ci).ColumnName
        Next

        ' Ghi dữ liệu
        Dim xRow As Integer = 2
        For Each dataView As DataRowView In dv
            For ci As Integer = 0 To numCols - 1
                ' Null and DBNull cells are written as empty strings; every other value goes in as
                ' its ToString text.
                worksheet.Cells(xRow, ci + 1).Value2 =
                    If(dataView.Row.Item(ci) IsNot Nothing AndAlso dataView.Row.Item(ci) IsNot DBNull.Value,
                       dataView.Row.Item(ci).ToString, "")
            Next
            xRow += 1
        Next

        ' Format
        Dim totalRow = dv.Count + 1
        Dim selrange = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(totalRow, numCols))
        BorderAll(selrange)

        ' Header bold
        Dim headerRange = worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(1, numCols))
        headerRange.Cells.Font.Bold = True
        headerRange.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        headerRange.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(208, 208, 208)) '#D0D0D0

        ' Auto fit tất cả cột
        For c As Integer = 1 To numCols
            selrange.Columns(c).AutoFit()
            Dim colW As Double = selrange.Columns(c).ColumnWidth
            ' Each width is auto-fitted, padded by 2 and clamped to 10–60, so an auto-fit width of
            ' 5 becomes 10 and one of 70 becomes 60.
            selrange.Columns(c).ColumnWidth = Math.Max(10, Math.Min(60, colW + 2))
            selrange.Columns(c).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Next
        selrange.Rows.AutoFit()

        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub

    ''' <summary>
    ''' Copy DataGrid vào Clipboard (fallback khi không có Excel)
    ''' </summary>
    Public Sub CopyDataGridToClipboard(DataGRD As System.Windows.Controls.DataGrid)
        Dim dv As DataView = TryCast(DataGRD.ItemsSource, DataView)
        If dv Is Nothing OrElse dv.Count = 0 Then Exit Sub

        ' Produces tab-separated text with a header line of column names, a layout Excel splits
        ' into cells on paste.
        Dim numCols = dv.Table.Columns.Count
        Dim lines As New List(Of String)

        Dim hdrs As New List(Of String)
        For ci As Integer = 0 To numCols - 1
            hdrs.Add(dv.Table.Columns(ci).ColumnName)
        Next
        lines.Add(String.Join(vbTab, hdrs))

        For Each rv As DataRowView In dv
            Dim cells As New List(Of String)
            For ci As Integer = 0 To numCols - 1
                cells.Add(If(rv.Row.Item(ci) IsNot Nothing AndAlso rv.Row.Item(ci) IsNot DBNull.Value,
                             rv.Row.Item(ci).ToString, ""))
            Next
            lines.Add(String.Join(vbTab, cells))
        Next

        ' Lines are joined with a bare line feed (vbLf), not CR LF.
        System.Windows.Clipboard.SetText(String.Join(vbLf, lines))
        System.Windows.MessageBox.Show("Đã Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste!", "Thông báo!")
    End Sub

    ' ==================== TH ====================
    ''' <summary>
    ''' Xuất bảng tổng hợp khối lượng ra Excel theo định dạng "Bảng tổng hợp khối lượng.xlsx"
    ''' Norlazo gồm: Sheet "VL-NC-M" (tổng hợp vật liệu - nhân công - máy)
    '''          Sheet "Giá vật tư" (bảng giá vật tư - nhân công - máy)
    '''          Sheet "Định mức" (STT, Mã hiệu, Tên, ĐV, Mã VT/NC/M, Tên VT/NC/M, ĐV, DM, Hệ số, Loại, Đơn giá, Thành tiền)
    '''          Sheet "Khối lượng" (bảng tổng hợp khối lượng, VLOOKUP Đơn giá, Thành tiền)
    ''' </summary>
    Public Sub XuatExcelTongHop(dtTongHop As DataTable, dtVLNCM As DataTable,
                            dtBangGia As DataTable, Optional updateProgress As Action(Of String, Integer) = Nothing)
        ' Only the quantity table is required. The material and price tables may be Nothing or
        ' empty, and then their sheets are created and named but left blank.
        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then
            System.Windows.MessageBox.Show("Chưa có dữ liệu khối lượng!", "Thông báo")
            Exit Sub
        End If
        Dim ExcelApp As String = "Excel.Application"
        Dim tp As Type = sxCAD.Marshal2.GetTypeFromProgID(ExcelApp, True)
        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            app = CType(sxCAD.Marshal2.GetActiveObject(ExcelApp),
                        Microsoft.Office.Interop.Excel.Application)
        Catch
            app = CType(Activator.CreateInstance(tp, True),
                        Microsoft.Office.Interop.Excel.Application)
        End Try
        If app Is Nothing Then
            System.Windows.MessageBox.Show("Excel is not properly installed!!")
            Exit Sub
        End If
        app.ScreenUpdating = False
        app.DisplayAlerts = False
        Dim missingType As Object = Type.Missing
        Dim workbook = app.Workbooks.Add(missingType)

        ' Progress is reported as a message plus a percentage rising from 25 to 92; the callback
        ' is optional.
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: VL-NC-M...", 25)
        Dim ws1 As Microsoft.Office.Interop.Excel.Worksheet = workbook.Worksheets(1)
        ws1.Name = "VL-NC-M"
        If dtVLNCM IsNot Nothing AndAlso dtVLNCM.Rows.Count > 0 Then
            GhiDataTableRaSheet(ws1, dtVLNCM, "TỔNG HỢP VẬT LIỆU - NHÂN CÔNG - MÁY")
        End If

        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Giá vật tư...", 40)
        ' Worksheets.Add takes the Before sheet first, so each new sheet lands to the left of the
        ' previous one and the tabs read Khối lượng, Định mức, Giá vật tư, VL-NC-M.
        Dim ws41 = CType(workbook.Worksheets.Add(ws1, missingType, missingType, missingType), Microsoft.Office.Interop.Excel.Worksheet)
        ' The sheet gets this exact name before any formula is written, because the formulas on
        ' 'Định mức' and VL-NC-M refer to 'Giá vật tư' by name.
        ws41.Name = ("Giá vật tư")
        If dtBangGia IsNot Nothing AndAlso dtBangGia.Rows.Count > 0 Then
            GhiDataTableRaSheet(ws41, dtBangGia, "BẢNG GIÁ VẬT TƯ - NHÂN CÔNG - MÁY")
        End If

        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Định mức...", 55)
        Dim ws2 = CType(workbook.Worksheets.Add(ws41, missingType, missingType, missingType), Microsoft.Office.Interop.Excel.Worksheet)
        ws2.Name = ("Định mức")
        Try
            ' Passing Nothing for DGT makes GhiSheetDinhMuc load the price list itself.
            GhiSheetDinhMuc(ws2, Nothing)
        Catch ex As Exception
            ' On failure the partly built workbook is left open and visible with updating and
            ' alerts restored, and no further sheets or formulas are written.
            app.ScreenUpdating = True
            app.DisplayAlerts = True
            app.Visible = True
            System.Windows.MessageBox.Show("Lỗi khi ghi Sheet Định mức: " & ex.Message, "Thông báo")
            Exit Sub
        End Try

        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang ghi Sheet: Khối lượng...", 65)
        Dim ws3 As Microsoft.Office.Interop.Excel.Worksheet = CType(workbook.Worksheets.Add(ws2, missingType, missingType, missingType), Microsoft.Office.Interop.Excel.Worksheet)
        ws3.Name = ("Khối lượng")
        GhiDataTableRaSheet(ws3, dtTongHop, "BẢNG TỔNG HỢP KHỐI LƯỢNG DỰ ÁN")

        ' ---- Cột VLOOKUP Đơn giá & Thành tiền cho dtTongHop ----
        Dim hRow As Integer = 3
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang tạo liên kết VLOOKUP...", 75)

        ' On sheets written by GhiDataTableRaSheet with a title, data begins on row 3 (title on
        ' row 1, header on row 2), which is why hRow is 3. IndexOf returns -1 for a missing
        ' column, so the +1 turns it into 0 and the checks below skip those formulas.
        Dim colMaHieu As Integer = dtTongHop.Columns.IndexOf("MaHieu") + 1
        Dim colDonGia As Integer = dtTongHop.Columns.IndexOf("DonGia") + 1
        Dim colThanhTien As Integer = dtTongHop.Columns.IndexOf("ThanhTien") + 1
        Dim colCong As Integer = dtTongHop.Columns.IndexOf("Cong") + 1

        ' The first row of the used range is added to its height to get the absolute last row of
        ' 'Định mức'. A range starting at row 1 and 40 rows tall gives 40.
        Dim srcLastRow As Integer = ws2.UsedRange.Rows.Count + ws2.UsedRange.Row - 1
        Dim srcRange As String = $"'Định mức'!B3:L{srcLastRow}"

        ' Counting B as column 1, the 11th column of B:L is L. The lookup therefore matches Mã
        ' hiệu in column B and returns column L, the Thành tiền that each item row sums from its
        ' detail rows.
        Dim lookupColIdx As Integer = 11

        If colMaHieu > 0 AndAlso colDonGia > 0 Then
            For r As Integer = hRow To dtTongHop.Rows.Count + hRow - 1
                Dim cMH = ws3.Cells(r, colMaHieu)
                ' Only rows with a non-blank Mã hiệu receive formulas, so detail rows, whose code
                ' cell is empty, keep their written text.
                If cMH.Value IsNot Nothing AndAlso cMH.Value.ToString.Trim <> "" Then
                    Dim cDG = ws3.Cells(r, colDonGia)
                    Dim colL As String = ColLetter(colMaHieu)
                    ' VLOOKUP with FALSE requires an exact code match, and IFERROR turns a missing
                    ' code into an empty string instead of #N/A.
                    cDG.Formula = $"=IFERROR(VLOOKUP({colL}{r},{srcRange},{lookupColIdx},FALSE),"""")"

                    If colThanhTien > 0 AndAlso colCong > 0 Then
                        Dim cTT = ws3.Cells(r, colThanhTien)
                        ' Thành tiền becomes Đơn giá times Cong on the same row, e.g. =F5*E5 when
                        ' DonGia is column F and Cong is column E.
                        cTT.Formula = $"={ColLetter(colDonGia)}{r}*{ColLetter(colCong)}{r}"
                    End If
                End If
            Next
        End If

        ' ---- 4. Cột VLOOKUP Đơn giá & Thành tiền cho dtVLNCM (tra giá từ dtBangGia) ----
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang tạo liên kết VL-NC-M...", 85)
        If dtVLNCM IsNot Nothing AndAlso dtVLNCM.Rows.Count > 0 AndAlso
               dtBangGia IsNot Nothing AndAlso dtBangGia.Rows.Count > 0 Then

            Dim colMH As Integer = dtVLNCM.Columns.IndexOf("MaHieu") + 1
            Dim colDG As Integer = dtVLNCM.Columns.IndexOf("DonGia") + 1
            Dim colTT As Integer = dtVLNCM.Columns.IndexOf("ThanhTien") + 1
            Dim colKL As Integer = dtVLNCM.Columns.IndexOf("KhoiLuong") + 1

            Dim colMH_bg As Integer = dtBangGia.Columns.IndexOf("MaHieu") + 1
            Dim colGT_bg As Integer = dtBangGia.Columns.IndexOf("GiaThang") + 1
            ' GhiDataTableRaSheet writes the 'Giá vật tư' data on rows 3 to Count + 2, so Count +
            ' 2 is the lookup range's last row.
            Dim bgLastRow As Integer = dtBangGia.Rows.Count + 2

            If colMH > 0 AndAlso colDG > 0 Then
                Dim vnSrc As String = $"'Giá vật tư'!{ColLetter(colMH_bg)}3:{ColLetter(colGT_bg)}{bgLastRow}"
                ' The range runs from the MaHieu column to the GiaThang column of the price sheet,
                ' and vnIdx is GiaThang's position inside it. With MaHieu in B (2) and GiaThang in
                ' F (6), it is 6 − 2 + 1 = 5.
                Dim vnIdx As Integer = colGT_bg - colMH_bg + 1

                For r As Integer = hRow To dtVLNCM.Rows.Count + hRow - 1
                    ' Same rule as for Khối lượng: only VL-NC-M rows with a code get the price
                    ' lookup, and their amount is Đơn giá times Khối lượng.
                    Dim cMH = ws1.Cells(r, colMH)
                    If cMH.Value IsNot Nothing AndAlso cMH.Value.ToString.Trim <> "" Then
                        Dim colL As String = ColLetter(colMH)
                        ws1.Cells(r, colDG).Formula = $"=IFERROR(VLOOKUP({colL}{r},{vnSrc},{vnIdx},FALSE),"""")"

                        If colTT > 0 AndAlso colKL > 0 Then
                            ws1.Cells(r, colTT).Formula = $"={ColLetter(colDG)}{r}*{ColLetter(colKL)}{r}"
                        End If
                    End If
                Next
            End If
        End If
        ' ==== 5. Format
        If updateProgress IsNot Nothing Then updateProgress.Invoke("Đang format chi tiết...", 92)
        ' The letters are fixed rather than looked up from dtTongHop. With the column order
        ' TaoDataTable builds, E is Cong, F is DonGia and G is ThanhTien, which is why those three
        ' get number formats.
        ws3.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ws3.Columns("A").ColumnWidth = 8
        ws3.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws3.Columns("C").ColumnWidth = 80
        ws3.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        ws3.Columns("C").WrapText = True
        ws3.Columns("D").ColumnWidth = 8
        ws3.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws3.Columns("E").ColumnWidth = 12
        ws3.Columns("E").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("E").NumberFormat = "#,##0.00"
        ws3.Columns("F").ColumnWidth = 12
        ws3.Columns("F").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("F").NumberFormat = "#,##0"
        ws3.Columns("G").ColumnWidth = 12
        ws3.Columns("G").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("G").NumberFormat = "#,##0"
        ws3.Columns("H").ColumnWidth = 12
        ws3.Columns("H").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws3.Columns("I").ColumnWidth = 8
        ws3.Columns("I").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("I").NumberFormat = "#,##0"
        ws3.Columns("J").ColumnWidth = 8
        ws3.Columns("J").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("J").NumberFormat = "#,##0"
        ws3.Columns("K").ColumnWidth = 8
        ws3.Columns("K").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("K").NumberFormat = "#,##0"
        ws3.Columns("L").ColumnWidth = 8
        ws3.Columns("L").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        ws3.Columns("L").NumberFormat = "#,##0"

        ' These widths replace the ones GhiSheetDinhMuc auto-fitted, keeping column C at 50 with
        ' wrapping for the task names.
        ws2.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ws2.Columns("A").ColumnWidth = 8
        ws2.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws2.Columns("C").ColumnWidth = 50
        ws2.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        ws2.Columns("C").WrapText = True
        ws2.Columns("D").ColumnWidth = 8
        ws2.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws2.Columns("E").ColumnWidth = 8
        ws2.Columns("E").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

        ws41.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ws1.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ws1.Columns("A").ColumnWidth = 8
        ws1.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ws1.Columns("C").ColumnWidth = 50
        ws1.Columns("C").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        ws1.Columns("C").WrapText = True
        ws1.Columns("D").ColumnWidth = 8
        ws1.Columns("D").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ' Activating 'Khối lượng' makes it the sheet on screen when Excel becomes visible.
        ws3.Activate()

        app.ScreenUpdating = True
        app.DisplayAlerts = True
        app.Visible = True
    End Sub

    ' ---- Ghi DataTable ra Sheet ----
    Private Sub GhiDataTableRaSheet(ws As Microsoft.Office.Interop.Excel.Worksheet, dt As DataTable, Optional title As String = "")
        ' Lays out one table on a sheet in this order: an optional merged title on row 1, a header
        ' row, the data, and a total row when a numeric column exists. Borders and widths then
        ' cover the header through the last row.
        Dim NUM_COL As Integer = dt.Columns.Count
        Dim NUM_ROW As Integer = dt.Rows.Count
        Dim xRow As Integer = 1

        ' ---- 0. Tiêu đề lớn trên cùng (nếu có) ----
        If Not String.IsNullOrEmpty(title) Then
            ws.Cells(1, 1).Value2 = title
            ' The title is merged across exactly the table's width, so dt needs at least one
            ' column.
            Dim tRng = ws.Range(ws.Cells(1, 1), ws.Cells(1, NUM_COL))
            tRng.Merge()
            tRng.Font.Bold = True
            tRng.Font.Size = 14
            tRng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            tRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(43, 87, 151))
            tRng.Font.Color = ColorTranslator.ToOle(Color.White)
            tRng.RowHeight = 30
            xRow = 2 'Bắt đầu header ở dòng 2
        End If

        ' ---- 1. Ghi Header ----
        Dim hdrMap As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"STT", "STT"}, {"MaHieu", "Mã hiệu"}, {"NoiDung", "Nội dung"},
            {"DonVi", "Đơn vị"}, {"Cong", "Cộng"}, {"DonGia", "Đơn giá"},
            {"ThanhTien", "Thành tiền"}, {"TenCK", "Tên CK"}, {"SoLuong", "Số lượng"},
            {"Dai", "Dài"}, {"Rong", "Rộng"}, {"Cao", "Cao"},
            {"KhoiLuong", "Khối lượng"}, {"TenVatTu", "Tên vật tư"},
            {"GiaGoc", "Giá gốc"}, {"GiaThang", "Giá tháng"},
            {"Loai", "Loại"}, {"TenCongViec", "Tên công việc"}
        }
        ' Known field names are shown in Vietnamese through hdrMap, matched ignoring case, and
        ' unknown names appear unchanged. The header goes in as a 1×N array, so the whole row is
        ' set in one Range assignment instead of one COM call per cell.
        Dim hdr(0, NUM_COL - 1) As Object
        For ci As Integer = 0 To NUM_COL - 1
            Dim cn = dt.Columns(ci).ColumnName
            hdr(0, ci) = If(hdrMap.ContainsKey(cn), hdrMap(cn), cn)
        Next
        ws.Range(ws.Cells(xRow, 1), ws.Cells(xRow, NUM_COL)).Value2 = hdr
        Dim hdrRange = ws.Range(ws.Cells(xRow, 1), ws.Cells(xRow, NUM_COL))
        hdrRange.Cells.Font.Bold = True
        hdrRange.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        hdrRange.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(208, 208, 208))

        ' ---- 2. Ghi dữ liệu ----
        Dim numericCols As String() = {"ThanhTien", "KhoiLuong", "Cong"}
        ' Only those of ThanhTien, KhoiLuong and Cong that exist in dt are totalled. colTotals is
        ' keyed by zero-based column index.
        Dim numColIdxList As New List(Of Integer)
        Dim colTotals As New Dictionary(Of Integer, Double)
        For Each cn In numericCols
            Dim cIdx = dt.Columns.IndexOf(cn)
            If cIdx >= 0 Then
                numColIdxList.Add(cIdx)
                colTotals(cIdx) = 0
            End If
        Next

        Dim dataArr(NUM_ROW - 1, NUM_COL - 1) As Object
        For ri As Integer = 0 To NUM_ROW - 1
            Dim dr = dt.Rows(ri)
            For ci As Integer = 0 To NUM_COL - 1
                ' Every data cell is written as text, with null and DBNull becoming "".
                Dim cellVal As Object = If(dr.Item(ci) IsNot Nothing AndAlso dr.Item(ci) IsNot DBNull.Value,
                                 dr.Item(ci).ToString, "")
                dataArr(ri, ci) = cellVal
                If numColIdxList.Contains(ci) Then
                    Dim dv As Double = 0
                    ' Commas are stripped before parsing, so "375,000" counts as 375000. Text that
                    ' does not parse, such as "" or a description, adds nothing.
                    If Double.TryParse(cellVal.ToString.Replace(",", ""), dv) Then
                        colTotals(ci) += dv
                    End If
                End If
            Next
        Next

        ' Data rows start right under the header: row 3 with a title, row 2 without.
        Dim dataStart As Integer = xRow + 1
        Dim dataEnd As Integer = dataStart + NUM_ROW - 1
        ' The whole data block goes in through a single two-dimensional array assignment.
        ws.Range(ws.Cells(dataStart, 1), ws.Cells(dataEnd, NUM_COL)).Value2 = dataArr

        ' ---- 3. Dòng tổng cộng (khi bảng có cột số cần cộng) ----
        Dim hasThanhTien As Boolean = numColIdxList.Count > 0
        ' Totals are written as Double values, unlike the text data cells, and the row gets the
        ' #,##0 format, so 1234.6 displays as 1,235.
        Dim totalRow As Integer = dataEnd + 1
        If hasThanhTien Then
            ws.Cells(totalRow, 1).Value2 = "TỔNG CỘNG"
            For Each ci In numColIdxList
                ws.Cells(totalRow, ci + 1).Value2 = colTotals(ci)
            Next
            Dim totalRng = ws.Range(ws.Cells(totalRow, 1), ws.Cells(totalRow, NUM_COL))
            totalRng.Font.Bold = True
            totalRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(255, 243, 224))
            totalRng.NumberFormat = "#,##0"
        End If
        ' Without any numeric column there is no total row, and borders stop at the last data row.
        Dim borderEndRow As Integer = If(hasThanhTien, totalRow, dataEnd)

        ' ---- 4. Viền ----
        Dim bRng = ws.Range(ws.Cells(xRow, 1), ws.Cells(borderEndRow, NUM_COL))
        BorderAll(bRng)

        ' ---- 5. Auto-fit ----
        For c As Integer = 1 To NUM_COL
            bRng.Columns(c).AutoFit()
            Dim colW As Double = bRng.Columns(c).ColumnWidth
            ' The range starts at the header, so the merged title does not drive the widths. Each
            ' width is auto-fitted, padded by 2 and clamped to 8–50, so 3 becomes 8 and 55 becomes
            ' 50.
            bRng.Columns(c).ColumnWidth = Math.Max(8, Math.Min(50, colW + 2))
            bRng.Columns(c).Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Next
        bRng.Rows.AutoFit()
    End Sub

    ' ---- Ghi Sheet Định mức ----
    ''' <summary>
    ''' Xuất Sheet "Định mức" theo chuẩn bảng tổng hợp:
    ''' STT | Mã hiệu | Tên công việc | Đơn vị | Mã VT/NC/M | Tên VT/NC/M | ĐV VT/NC/M | Định mức | Hệ số | Loại | Đơn giá | Thành tiền
    ''' </summary>
    Private Sub GhiSheetDinhMuc(ws As Microsoft.Office.Interop.Excel.Worksheet, Optional DGT As List(Of DuToan.DinhMuc) = Nothing)
        ' Any exception stops the sheet where it stands and is passed on to the caller, which
        ' then does not build the Khối lượng lookups.
        Try
            ' ---- 1. Đọc dữ liệu định mức từ file ----
            Dim list = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            ' With no norms loaded the sheet is left completely empty, without title or header,
            ' and the caller still goes on to the other sheets.
            If list Is Nothing OrElse list.Count = 0 Then Exit Sub
            ' ---- Đọc giá thang từ bang_gia_vatlieu ----
            If DGT Is Nothing Then
                ' When no price list is passed in, it is loaded from file. In prcMap, duplicate
                ' codes keep the first price, compared ignoring case.
                DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            End If
            Dim prcMap As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            For Each dm In DGT
                If Not String.IsNullOrEmpty(dm.MaHieu) AndAlso Not prcMap.ContainsKey(dm.MaHieu) Then
                    prcMap(dm.MaHieu) = dm.GiaThang
                End If
            Next

            ' vnStart is where the 'Giá vật tư' lookup range ends, two rows past the price count,
            ' matching data that starts on row 3.
            Dim vnStart As Integer = If(DGT IsNot Nothing, DGT.Count + 2, 1000)

            ' Danh sách dòng Mục để tính tổng ThanhTien
            Dim ttColIdx As New List(Of Integer)

            ' ---- Ghi Header ----
            Dim headers As String() = {"STT", "Mã hiệu", "Tên công việc", "Đơn vị",
                                       "Mã VT/NC/M", "Tên VT/NC/M", "ĐV VT/NC/M",
                                       "Định mức", "Hệ số", "Loại",
                                       "Đơn giá", "Thành tiền"}
            ws.Cells(1, 1).Value2 = "BẢNG ĐỊNH MỨC CHI TIẾT"
            Dim tRng = ws.Range(ws.Cells(1, 1), ws.Cells(1, headers.Length))
            tRng.Merge()
            tRng.Font.Bold = True
            tRng.Font.Size = 14
            tRng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            tRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(43, 87, 151))
            tRng.Font.Color = ColorTranslator.ToOle(Color.White)
            tRng.RowHeight = 30
            For hi As Integer = 0 To headers.Length - 1
                ws.Cells(2, hi + 1).Value2 = headers(hi)
            Next

            ' ---- 2. Ghi từng Định mức theo nhóm ----
            Dim xRow As Integer = 3
            ' dmIndex counts only norms that have a code, so STT numbers stay consecutive when
            ' code-less entries are skipped.
            Dim dmIndex As Integer = 0
            Dim totalThanhTien As Double = 0

            For Each dm In list

                If String.IsNullOrEmpty(dm.MaHieu) Then Continue For
                dmIndex += 1
                ' mucRow remembers the item row so its SUM formula can be written once the detail
                ' rows below it are known.
                Dim mucRow As Integer = xRow

                ' --- Dòng Mục (bold) ---
                ws.Cells(xRow, 1).Value2 = dmIndex.ToString()
                ws.Cells(xRow, 2).Value2 = If(dm.MaHieu, "")
                ws.Cells(xRow, 3).Value2 = If(dm.TenCongViec, "")
                ws.Cells(xRow, 4).Value2 = If(dm.DonVi, "")
                xRow += 1

                ' --- Dòng chi tiết VL-NC-M (VLOOKUP cột E) ---
                If dm.VLNCM IsNot Nothing AndAlso dm.VLNCM.Count > 0 Then
                    For Each vl In dm.VLNCM
                        ws.Cells(xRow, 5).Value2 = If(vl.MaHieu, "")
                        ws.Cells(xRow, 6).Value2 = If(vl.TenCongViec, "")
                        ws.Cells(xRow, 7).Value2 = If(vl.DonVi, "")
                        ws.Cells(xRow, 8).Value2 = vl.DM
                        ws.Cells(xRow, 9).Value2 = vl.HeSo
                        ' A type other than VL, NC or M leaves column J blank.
                        Select Case vl.LoaiDinhMuc
                            Case DuToan.LoaiDinhMuc.VL : ws.Cells(xRow, 10).Value2 = "VL"
                            Case DuToan.LoaiDinhMuc.NC : ws.Cells(xRow, 10).Value2 = "NC"
                            Case DuToan.LoaiDinhMuc.M : ws.Cells(xRow, 10).Value2 = "M"
                        End Select

                        ' ---- Cột K: Đơn giá – VLOOKUP tra giá thang từ 'Giá vật tư'!B3:F{vnStart} ----
                        If Not String.IsNullOrEmpty(vl.MaHieu) Then
                            ' The lookup range B:F of 'Giá vật tư' returns its fifth column, F.
                            ' Detail rows without a code get no price formula, so K stays empty.
                            ws.Cells(xRow, 11).Formula = $"=IFERROR(VLOOKUP(E{xRow},'Giá vật tư'!B3:F{vnStart},5,FALSE),"""")"
                        End If

                        ' ---- Cột L: Thành tiền = ĐM(cột H) * Hệ số(I) * Đơn giá(K) ----
                        ws.Cells(xRow, 12).Formula = $"=IFERROR(H{xRow}*I{xRow}*K{xRow},0)"

                        xRow += 1
                    Next
                End If

                '--- Cập nhật ThanhTien cho dòng Mục (bold) = SUM(L) các dòng phía dưới ---
                If xRow > mucRow + 1 Then
                    ws.Cells(mucRow, 12).Formula = $"=SUM(L{mucRow + 1}:L{xRow - 1})"
                End If
                ' Every item row is recorded, even one without details, so the grand total
                ' includes it; an empty L cell counts as 0 in SUM.
                ttColIdx.Add(mucRow)

                'Dòng Mục: in đậm, tô màu
                Dim mucRng = ws.Range(ws.Cells(mucRow, 1), ws.Cells(mucRow, headers.Length))
                mucRng.Font.Bold = True
                mucRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(227, 242, 253))
            Next

            ' ---- 3. Dòng tổng cộng ----
            ws.Cells(xRow, 1).Value2 = "TỔNG CỘNG"
            If ttColIdx.Count > 0 Then
                Dim sumRefs As String = "," 'Ký tự phân tách các ô trong SUM
                ' The grand total lists each item cell separately, e.g. =SUM(L3,L7,L12), rather
                ' than one range, so detail amounts are not counted a second time.
                Dim strResult As String = String.Join(sumRefs, ttColIdx.Select(Function(r As Integer) "L" & r))
                ws.Cells(xRow, 12).Formula = $"=SUM({strResult})"
            End If

            Dim totalRng = ws.Range(ws.Cells(xRow, 1), ws.Cells(xRow, headers.Length))
            totalRng.Font.Bold = True
            totalRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(255, 243, 224))

            ' ---- 4. Viền + định dạng ----
            Dim dataEndRow As Integer = xRow
            ' Borders and auto-fit start at header row 2, leaving out the merged title on row 1.
            Dim bRng = ws.Range(ws.Cells(2, 1), ws.Cells(dataEndRow, headers.Length))
            BorderAll(bRng)

            Dim hdrRng = ws.Range(ws.Cells(2, 1), ws.Cells(2, headers.Length))
            hdrRng.Cells.Font.Bold = True
            hdrRng.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            hdrRng.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(208, 208, 208))

            ' Format số cho cột tính toán
            ws.Columns(11).NumberFormat = "#,##0"
            ws.Columns(12).NumberFormat = "#,##0"

            For c As Integer = 1 To headers.Length
                bRng.Columns(c).AutoFit()
                Dim colW As Double = bRng.Columns(c).ColumnWidth
                bRng.Columns(c).ColumnWidth = Math.Max(8, Math.Min(50, colW + 2))
            Next
            bRng.Rows.AutoFit()
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception and keeps its original stack
            ' trace.
            Throw
        End Try
    End Sub

    ' ---- Format cột số (cho các sheet Excel) ----
    Private Sub FormatNumberColumns(ws As Microsoft.Office.Interop.Excel.Worksheet, dt As DataTable)
        ' Applies a grouped integer format and right alignment to whichever of these six columns
        ' exist in dt, mapping each zero-based DataTable index to a one-based sheet column.
        Dim numCols As String() = {"DonGia", "ThanhTien", "KhoiLuong", "Cong", "GiaGoc", "GiaThang"}
        For Each cn In numCols
            Dim ci = dt.Columns.IndexOf(cn)
            If ci >= 0 Then
                ws.Columns(ci + 1).NumberFormat = "#,##0"
                ws.Columns(ci + 1).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            End If
        Next
    End Sub

    ' ---- Hàm chuyển index cột thành chữ (1→A, 26→Z, 27→AA) ----
    Private Function ColLetter(colNum As Integer) As String
        ' Letters are a base-26 count with no zero digit: subtracting 1 before each Mod makes 26
        ' give "Z". For 28: 27 Mod 26 = 1 gives B, 27 \ 26 = 1, then 0 gives A, so "AB". Zero or a
        ' negative number returns "".
        Dim result As String = ""
        While colNum > 0
            colNum -= 1
            result = Chr(65 + colNum Mod 26) & result
            colNum \= 26
        End While
        Return result
    End Function

End Module
