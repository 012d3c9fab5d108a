' Reads and writes tab-separated text files of work items, quantities and monthly prices as
' DinhMuc objects, and turns text into numbers. TaiFile treats a row with a non-empty first field
' as a work item, and the blank-first-field rows after it as that item's components. SaveFileDM
' writes the same column layout back. The flat readers and the list overloads fill in STT, code,
' name, unit and a quantity or price. The three converters return the default whenever parsing
' fails.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports vallavan.Mat_Bang_Dam
Namespace DuToan
Module TaiFileDinhMuc
    Public Function TaiFile(Optional path As String = Nothing) As List(Of DinhMuc)
        Dim ds As New List(Of DinhMuc)
        ' A null or empty path falls back to the sample file from Files.ReadSampleFile.
        Dim lines = If(String.IsNullOrEmpty(path), Files.ReadSampleFile(LoaiFile.DinhMuc), IO.File.ReadAllLines(path))
        For i As Int32 = 0 To lines.Length - 1
            Dim elems = lines(i).Split(vbTab)
            Dim strings = elems.Select(Function(x) x.Trim).ToList
            If strings.Count < 2 Then Continue For
            ' A work-item row needs a non-empty first field and at least five fields. It takes the
            ' code from column 1, the name from 3 and the unit from 4, and ignores column 2.
            If strings(0) <> "" AndAlso strings.Count > 4 Then
                Dim dm As New DinhMuc With {.MaHieu = strings(1), .TenCongViec = strings(3), .DonVi = strings(4), .VLNCM = New List(Of DinhMuc)}
                ' Scans forward for component rows. These have an empty first field and more than
                ' five fields, with the code in column 2, the amount in 5 and the coefficient in
                ' 7.
                For j As Int32 = i + 1 To lines.Length - 1
                    Dim elems2 = lines(j).Split(vbTab)
                    Dim strings2 = elems2.Select(Function(x) x.Trim).ToList
                    If strings2.Count > 5 AndAlso strings2(0) = "" Then
                        ' Rows coded GT, LN or VAT in any letter case are not added as components.
                        If strings2(2).ToUpper <> "GT" AndAlso strings2(2).ToUpper <> "LN" AndAlso strings2(2).ToUpper <> "VAT" Then
                            Dim vl As New DinhMuc With {.MaHieu = strings2(2), .TenCongViec = strings2(3), .DonVi = strings2(4), .DM = Maths.CDouble(strings2(5), 0), .HeSo = 1}
                            ' The comma becomes a dot before parsing, so "1,5" is read as 1.5. An
                            ' unparsable value gives 0.
                            If strings2.Count > 7 Then vl.HeSo = Maths.CDouble(strings2(7).Replace(",", ".").Trim, 0)
                            dm.VLNCM.Add(vl)
                            ' An exact "NC" is labour. Any other code containing V or TT, such as
                            ' "V001", counts as material. Everything else is machine.
                            If strings2(2).ToUpper = "NC" Then
                                vl.LoaiDinhMuc = LoaiDinhMuc.NC
                            ElseIf strings2(2).ToUpper.Contains("V") OrElse strings2(2).ToUpper.Contains("TT") Then
                                vl.LoaiDinhMuc = LoaiDinhMuc.VL
                            Else
                                vl.LoaiDinhMuc = LoaiDinhMuc.M
                            End If
                        End If
                    End If
                    ' The scan stops at the next work-item row, and the outer loop then handles
                    ' that row itself.
                    If strings2(0) <> "" Then Exit For
                Next
                ' STT is the 1-based position among the kept work items, not the number in the
                ' file.
                dm.STT = (1 + ds.Count).ToString
                ds.Add(dm)
            End If
        Next


        ' Categories are set by fixed positions 0–23 and 105, so the file must give at least 106
        ' work items or this indexing throws.
        For i As Int32 = 0 To 7
            ds(i).HangMuc = "MÓNG ĐƠN"
        Next
        For i As Int32 = 8 To 15
            ds(i).HangMuc = "MÓNG BĂNG"
        Next
        For i As Int32 = 16 To 23
            ds(i).HangMuc = "MÓNG CỌC"
        Next

        ds(105).HangMuc = "MÓNG CỌC"

        Return ds
    End Function
    Public Sub SaveFileDM(dms As List(Of DinhMuc))
        Dim arr As New List(Of String)
        For Each dm In dms
            ' Leaves column 2 empty so code, name and unit stay in columns 1, 3 and 4, where
            ' TaiFile reads them.
            arr.Add(String.Join(vbTab, {dm.STT, dm.MaHieu, "", dm.TenCongViec, dm.DonVi, ""}))
            For Each vl In dm.VLNCM
                ' Puts the amount in column 5 and the coefficient in column 7, with column 6
                ' empty, to match TaiFile's component columns.
                arr.Add(String.Join(vbTab, {"", "", vl.MaHieu, vl.TenCongViec, vl.DonVi, vl.DM, "", vl.HeSo, ""}))
            Next
        Next
        ' Writes to the Data folder beside the assembly, named after the enum value plus ".txt".
        System.IO.File.WriteAllLines(IO.Path.Combine(Files.AssemblyDirectory, "Data", LoaiFile.DinhMuc.ToString & ".txt"), arr)
    End Sub
    Public Function TaiFileKhoiLuong() As List(Of DinhMuc)
        Dim ds As New List(Of DinhMuc)
        Dim lines = Files.ReadSampleFile(LoaiFile.KhoiLuongMau)
        For i As Int32 = 0 To lines.Length - 1
            Dim elems = lines(i).Split(vbTab)
            Dim strings = elems.Select(Function(x) x.Trim).ToList
            ' Any row whose first field is empty is skipped. Split always returns at least one
            ' field, so index 0 exists.
            If strings(0) = "" Then Continue For
            If strings.Count >= 5 Then
                ' The quantity uses a comma as the decimal mark, e.g. "2,5" becomes 2.5.
                Dim dm As New DinhMuc With {.STT = strings(0), .MaHieu = strings(1), .TenCongViec = strings(2), .DonVi = strings(3), .KhoiLuong = Maths.CDouble(strings(4).Replace(",", "."), 0)}
                ds.Add(dm)
            End If
        Next
        Return ds
    End Function
    Public Function TaiFileKhoiLuongDemo(DMS As List(Of DinhMuc))
        Dim ds As New List(Of DinhMuc)
        For i = 0 To DMS.Count - 1
            Dim dm As DinhMuc = DMS(i).Clone
            ' Each clone starts with a quantity of 1.
            dm.KhoiLuong = 1
            ds.Add(dm)
        Next
        Return ds
    End Function
    Public Sub UpdateDM(DMS As DinhMuc, kl As Double, hm As String, diengiai As List(Of String))
        DMS.KhoiLuong = kl : DMS.HangMuc = hm : DMS.DienGiai = diengiai
    End Sub
    Public Function TaiFileKhoiLuong(DMS As List(Of DinhMuc), kls As List(Of Double)) As List(Of DinhMuc)
        Dim ds As New List(Of DinhMuc)
        ' Pairs items and quantities by index and stops at the shorter list, so 10 items with 7
        ' quantities give 7 results.
        For i As Int32 = 0 To Math.Min(kls.Count, DMS.Count) - 1
            Dim dm As DinhMuc = DMS(i).Clone
            dm.KhoiLuong = kls(i)
            ds.Add(dm)
        Next
        Return ds
    End Function
    Public Function TaiFileGiaThang() As List(Of DinhMuc)
        Dim ds As New List(Of DinhMuc)
        Dim lines = Files.ReadSampleFile(LoaiFile.GiaThangMau)
        For i As Int32 = 0 To lines.Length - 1
            Dim elems = lines(i).Split(vbTab)
            Dim strings = elems.Select(Function(x) x.Trim).ToList
            If strings(0) = "" Then Continue For
            If strings.Count >= 5 Then
                ' Here commas are removed as thousands separators, so "1,250,000" becomes 1250000.
                ' The result is stored in both DonGia and GiaThang.
                Dim dm As New DinhMuc With {.STT = strings(0), .MaHieu = strings(1), .TenCongViec = strings(2), .DonVi = strings(3), .DonGia = Maths.CDouble(strings(4).Replace(",", ""), 0), .GiaThang = Maths.CDouble(strings(4).Replace(",", ""), 0)}

                ' Uses the same labour, material and machine rule as TaiFile, applied to the code
                ' in column 1.
                If strings(1).ToUpper = "NC" Then
                    dm.LoaiDinhMuc = LoaiDinhMuc.NC
                ElseIf strings(1).ToUpper.Contains("V") OrElse strings(1).ToUpper.Contains("TT") Then
                    dm.LoaiDinhMuc = LoaiDinhMuc.VL
                Else
                    dm.LoaiDinhMuc = LoaiDinhMuc.M
                End If

                ds.Add(dm)
            End If
        Next
        Return ds
    End Function
    Public Sub SaveFileGiaThang(dms As List(Of DinhMuc))

        Dim strings As New List(Of String)
        For i As Integer = 0 To dms.Count - 1
            ' Writes the zero-based index as STT, followed by the four columns that
            ' TaiFileGiaThang reads back.
            Dim s As String = String.Join(vbTab, {i.ToString, dms(i).MaHieu, dms(i).TenCongViec, dms(i).DonVi, dms(i).GiaThang})
            strings.Add(s)
        Next
        IO.File.WriteAllLines(IO.Path.Combine(Files.AssemblyDirectory, "Data", LoaiFile.GiaThangMau.ToString & ".txt"), strings)

    End Sub
    <Extension>
    Public Function CDouble2(obj As Object, Optional def As Double = 0) As Double
        ' A failed TryParse sets result to 0, so def is restored. A Nothing obj throws inside Try
        ' and leaves def.
        Dim result As Double = def
        Try
            If Not Double.TryParse(obj.ToString, result) Then result = def
        Catch
        End Try
        Return result
    End Function
    <Extension>
    Public Function CDouble(ByVal obj As TextBox, Optional def As Double = 0) As Double
        ' Same as CDouble2, but reads the TextBox text.
        Dim result As Double = def
        Try
            If Not Double.TryParse(obj.Text, result) Then result = def
        Catch
        End Try
        Return result
    End Function
    <Extension>
    Public Function CDouble(ByVal obj As Label, Optional def As Double = 0) As Double
        ' Same as CDouble2, but reads the Label text.
        Dim result As Double = def
        Try
            If Not Double.TryParse(obj.Text, result) Then result = def
        Catch
        End Try
        Return result
    End Function

End Module
End Namespace
