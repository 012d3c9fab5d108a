Imports System.IO

Namespace Shop_Tuong
''' <summary>
''' Định nghĩa một loại cấu kiện trong danh sách quản lý Loại cấu kiện.
''' Mỗi loại gắn với 1 symbol (TT/TN/OP/...), tính chất (cách tính tương ứng)
''' và đơn vị ghi khối lượng.
''' </summary>
Public Class LoaiCauKien
    Public Property Name As String       = ""               ' Tên đầy đủ tiếng Việt (vd. "Sơn bả")
    Public Property Symbol As String     = ""               ' Ký hiệu ngắn (vd. "SB")
    Public Property Nhom As Integer      = 1                ' 1=Bề mặt, 2=Mảng đặc, 3=Phụ
    Public Property TinhChat As String   = "TT_MET"         ' TT_CAO | TT_MET | COT | DAM | ...
    Public Property DonVi As String      = "m"              ' m | m2 | m3
End Class
''' <summary>
''' Lưu trữ danh sách Loại cấu kiện trong file cktypes.txt thuộc thư mục ApplicationData.
''' Format file: mỗi dòng "Name|Symbol|Nhom|TinhChat|DonVi".
''' </summary>
Public Module LoaiCauKienStore
    Private _items As List(Of LoaiCauKien)

    Public ReadOnly Property Items As List(Of LoaiCauKien)
        Get
            ' Loaded lazily on first access. Save replaces the list by reloading from the file.
            If _items Is Nothing Then _items = Load()
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Matching ignores case. If symbols repeat, only the first entry is ever returned.
    ''' </summary>
    Public Function FindBySymbol(symbol As String) As LoaiCauKien
        If symbol Is Nothing Then Return Nothing
        For Each ck As LoaiCauKien In Items
            If String.Equals(ck.Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then Return ck
        Next
        Return Nothing
    End Function

    Private Function FilePath() As String
        Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "sxCAD", "ShopTuong")
        ' Creates the folder if it is missing and does nothing if it exists, so the path is always
        ' writable-ready.
        Directory.CreateDirectory(dir)
        Return Path.Combine(dir, "cktypes.txt")
    End Function

    Private Function MotLoai(ten As String, kh As String, nhom As Integer, tc As String, dv As String) As LoaiCauKien
        Return New LoaiCauKien With {.Name = ten, .Symbol = kh, .Nhom = nhom, .TinhChat = tc, .DonVi = dv}
    End Function

    ' Mặc định: tên, ký hiệu, nhóm, tính chất, đơn vị.
    Private Function Defaults() As List(Of LoaiCauKien)
        ' Keep symbols unique, since Load and FindBySymbol match on symbol ignoring case.
        Return New List(Of LoaiCauKien) From { ' === Nhóm 1: Bề mặt tường/trần — TT_CAO/TT_MET, ra m2 hoặc m ===
            MotLoai("Trát trong",   "TT", 1, "TT_CAO", "m2"),
            MotLoai("Trát ngoài",   "TN", 1, "TT_CAO", "m2"),
            MotLoai("Ốp gạch/đá",   "OP", 1, "TT_CAO", "m2"),
            MotLoai("Sơn bả",       "SB", 1, "TT_CAO", "m2"),
            MotLoai("Len gỗ",       "LG", 1, "TT_MET", "m"),
            MotLoai("Len gạch",     "LA", 1, "TT_MET", "m"),
            MotLoai("Phào chỉ",     "PC", 1, "TT_MET", "m"), ' === Nhóm 2: Cột/Trụ/Dầm/Sàn, ra m3 ===
            MotLoai("Cột / Trụ / Vách", "CO", 2, "COT", "m3"),
            MotLoai("Dầm",          "DM", 2, "DAM", "m3"),
            MotLoai("Dầm cong",     "DC", 2, "DAM", "m3"),
            MotLoai("Lanh tô",      "LT", 2, "DAM", "m3"),
            MotLoai("Giằng tường",  "GT", 2, "DAM", "m3"),
            MotLoai("Sàn bê tông",  "SA", 2, "SAN_DAY", "m3"), ' === Nhóm 3: Phụ trợ - m2 ===
            MotLoai("Lát sàn",      "LS", 3, "PHU_M2", "m2"),
            MotLoai("Trần",         "TR", 3, "PHU_M2", "m2"),
            MotLoai("Trát trần",    "TC", 3, "PHU_M2", "m2"),
            MotLoai("Cán nền",      "CN", 3, "PHU_M2", "m2"),
            MotLoai("Chống thấm",   "CT", 3, "PHU_M2", "m2"),
            MotLoai("Lỗ thủng",     "LO", 3, "LO_TRU", "m2"), ' === Tường đặc biệt ===
            MotLoai("Tường cong",     "TU", 1, "TUONG_KHAC", "m3"),
            MotLoai("Tường thu hồi",  "TH", 1, "TUONG_KHAC", "m3")
        }
    End Function

    Public Function Load() As List(Of LoaiCauKien)
        Dim result As New List(Of LoaiCauKien)
        ' Any read error is swallowed. The defaults below then fill the list.
        Try
            Dim p As String = FilePath()
            If File.Exists(p) Then
                For Each ln As String In File.ReadAllLines(p)
                    Dim parts() As String = ln.Split("|"c)
                    ' Lines with fewer than five fields or a blank name are skipped. Extra fields
                    ' are ignored.
                    If parts.Length >= 5 AndAlso parts(0).Trim().Length > 0 Then
                        Dim nhom As Integer = 1
                        ' A failed parse sets nhom to 0, which the clamp turns into 1. Likewise 7
                        ' becomes 3.
                        Integer.TryParse(parts(2), nhom)
                        result.Add(New LoaiCauKien With {
                            .Name     = parts(0).Trim(),
                            .Symbol   = parts(1).Trim(),
                            .Nhom     = Math.Max(1, Math.Min(3, nhom)),
                            .TinhChat = parts(3).Trim().ToUpperInvariant(),
                            .DonVi    = parts(4).Trim()})
                    End If
                Next
            End If
        Catch
        End Try
        ' A missing, unreadable or empty file gives the full default list.
        If result.Count = 0 Then result = Defaults()
        ' Bổ sung default còn thiếu (so khớp theo Symbol)
        For Each d In Defaults()
            ' Every default whose symbol is absent is appended, so a removed built-in type comes
            ' back on the next load. Types already present keep their file values.
            Dim exists As Boolean = False
            For Each x In result
                If String.Equals(x.Symbol, d.Symbol, StringComparison.OrdinalIgnoreCase) Then exists = True : Exit For
            Next
            If Not exists Then result.Add(d)
        Next
        Return result
    End Function

    Public Sub Save(list As List(Of LoaiCauKien))
        ' A failed write is passed on to the caller and Items keeps its previous contents.
            Dim lines As New List(Of String)
            For Each ck As LoaiCauKien In list
                ' Nameless entries are dropped, matching Load, which skips blank names.
                If ck.Name Is Nothing OrElse ck.Name.Trim().Length = 0 Then Continue For
                ' '|' separates fields, so any '|' inside a value becomes '/'. A null symbol or
                ' unit is written empty, and a null TinhChat is written as TT_MET.
                lines.Add(ck.Name.Replace("|"c, "/"c) & "|" & (If(ck.Symbol, "")).Replace("|"c, "/"c) & "|" & ck.Nhom & "|" & (If(ck.TinhChat, "TT_MET")).Replace("|"c, "/"c) & "|" & (If(ck.DonVi, "")).Replace("|"c, "/"c))
            Next
            File.WriteAllLines(FilePath(), lines.ToArray())
            ' Reloading reapplies the clamping, upper-casing and missing defaults, so Items equals
            ' what a later Load returns.
            _items = Load()
    End Sub
End Module
End Namespace
