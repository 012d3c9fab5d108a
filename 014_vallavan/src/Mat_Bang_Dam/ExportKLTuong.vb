' Builds an Excel quantity take-off sheet from a list of wall-plan segments and leaves it open in
' Excel, unsaved. Export starts Excel through COM interop and forces "." and "," as separators
' while it writes. It draws a two-row header over columns A–M, then writes two priced items. The
' first is a volume item that adds each wall and subtracts the columns and openings found along
' it. The second is an area item that counts both wall faces, subtracts openings twice and adds
' door reveals, linking to opening cells stored by the first item, so the two sections must run in
' that order.
Imports Microsoft.Office.Interop.Excel
Imports System.Globalization
Namespace Mat_Bang_Dam
Module ExportKLTuong
    ''' <summary>
    ''' Each row's result is an Excel formula over that row's count and size cells, so edits made in
    ''' the sheet recompute the totals; WhatType supplies the component labels.
    ''' </summary>
    Public Sub Export(wpfs As List(Of ItemSegment))
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim eapp = New Microsoft.Office.Interop.Excel.Application
        Dim ewbook = eapp.Workbooks.Add(misValue)
        eapp.StandardFont = "Times New Roman"
        eapp.StandardFontSize = 11
        ' The user's separator settings are captured so both the success path and the Catch block
        ' can put them back.
        Dim previousUseSystemSeparator = eapp.UseSystemSeparators
        Dim decimalSeparator = eapp.DecimalSeparator
        Dim thousandsSeparator = eapp.ThousandsSeparator
        Try
        ' Numeric literals inside the formulas below are formatted with the invariant culture, so
        ' Excel is made to read "." as the decimal mark while the sheet is written.
        eapp.DecimalSeparator = "."
        eapp.ThousandsSeparator = ","
        eapp.UseSystemSeparators = False
        Dim ews As Worksheet = ewbook.Worksheets(1)

        ews.Name = "Khoi luong"
        Dim r = 1
        Dim c = 1
        Dim s As String
        Dim t As Integer
        Dim rg As Range
        'Title
        Dim title = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
        ' Thirteen tab-separated headers for columns A–M: the seven tabs after "Khối lượng" leave
        ' six empty fields, so that heading spans E–K, and a1 supplies the sub-headers for those
        ' seven columns.
        Dim a0 = "STT" & vbTab & "Mã hiệu" & vbTab & "Nội dung công việc" & vbTab & "Đơn vị" & vbTab & "Khối lượng" & New String(vbTab, 7) & "Đơn giá" & vbTab & "Thành tiền"
        Dim a1 = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "Cấu kiện" & vbTab & "Số lượng" & vbTab & "Dài" & vbTab & "Rộng" & vbTab & "Cao" & vbTab & "Cộng" & vbTab & "Tổng" & vbTab & "" & vbTab & ""
        Dim aa0 = a0.Split(New String() {vbTab}, StringSplitOptions.None)
        Dim aa1 = a1.Split(New String() {vbTab}, StringSplitOptions.None)
        ews.Cells(r, c).Value2 = title
        rg = ews.Range("A1", "M1")
        rg.Font.Bold = True
        rg.Font.Size = 16
        rg.Merge()
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        r += 1
        r += 1
        rg = ews.Range("A3", "M4")
        rg.Font.Bold = True
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        ExportKLSanWPF.SetBorders(rg)

        rg = ews.Range("E3", "K3")
        rg.Merge()
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        For i = 0 To aa0.Length - 1
            ews.Cells(r, c + i).Value2 = aa0(i)
            ' Columns with no sub-header (A–D, L, M) merge their header across rows 3 and 4.
            If aa1(i) = "" Then ews.Range(ews.Cells(r, (c + i)), ews.Cells(r + 1, (c + i))).Merge()
            ews.Cells(r, c + i).WrapText = True
        Next

        r += 1
        c = 1
        For i = 0 To aa1.Length - 1
            If aa1(i) <> "" Then
                ews.Cells(r, (c + i)).Value2 = aa1(i)
            End If
        Next
        r += 1
        ' s ("0.00#") shows at least two decimals on result cells; formatCoDinh ("0.###") formats
        ' sizes with up to three.
        Dim formatAdd = "0.00#"
        Dim formatCoDinh = "0.###"
        s = formatAdd
        vallavan.Mat_bang_dam.EDs.Princ("Export: NumberFormat=" & s, "")
        c = 0
        ews.Cells(r, (1 + c)).Value2 = "1"
        ews.Cells(r, (2 + c)).Value2 = "AE.22213"
        ews.Cells(r, (3 + c)).Value2 = "Xây gạch đất sét nung 6,5x10,5x22, xây tường thẳng, chiều dày <= 33cm, chiều cao <= 6m, vữa XM PCB30, cát mịn 1,5-2, mác 75"
        ews.Cells(r, (4 + c)).Value2 = "m3"
        ews.Cells(r, (4 + c)).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ews.Cells(r, (4 + c)).VerticalAlignment = XlVAlign.xlVAlignCenter
        rg = ews.Range(ews.Cells(r, (1 + c)), ews.Cells(r, (aa0.Length + c)))
        rg.Font.Bold = True

        ' t remembers the item's title row, where the total for the item is written after the
        ' loop.
        t = r
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            Dim g = True
            Dim r0 = r
            ' Each wall produces a header row, its own row, then one row per column group or
            ' opening that lies on it.
            For Each tw In wpf.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                r += 1
                ' The first header is a formula that shows the E cell text plus a colon; later
                ' walls of the same axis get a literal "(tiếp)" heading instead.
                ews.Cells(r, (3 + c)).Value2 = If(g = True, "=r[0]c[2]&"":""", "Trục " & wpf.Name & " (tiếp):")
                ews.Cells(r, (3 + c)).Font.Italic = True
                ews.Cells(r, (5 + c)).Value2 = "Trục " & wpf.Name
                r += 1
                ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&" & (If(tw.Rectangle Is Nothing, 0, tw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                ews.Cells(r, (3 + c)).WrapText = True
                ews.Cells(r, (5 + c)).Value2 = "Tường"
                'SL
                ews.Cells(r, (6 + c)).Value2 = wpf.Count
                ' Without a rectangle, the area is 0; otherwise Area × 0.001 × 0.001 scales it,
                ' e.g. 4,500,000 becomes 4.5. The result is count (F) × I × that scaled area.
                ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (If(tw.Rectangle Is Nothing, 0, tw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture)
                ews.Cells(r, (10 + c)).NumberFormat = s
                ' With a rectangle, both label and result are rebuilt from cells: volume = count ×
                ' Dai (G) × wall T (H) × Rong (I).
                If Not tw.Rectangle Is Nothing AndAlso tw.Rectangle.HasValue Then
                    ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ews.Cells(r, (7 + c)).Value2 = tw.Rectangle.Dai.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                    ews.Cells(r, (8 + c)).Value2 = tw.T.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                    ews.Cells(r, (9 + c)).Value2 = tw.Rectangle.Rong.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                    ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                End If
                g = False
                ' Collects segments whose midpoint InsideP places on this wall's P01–P02 line with
                ' tolerance 1; "<> Nothing" drops the enum's zero value.
                Dim cs = wpf.Items.Where(Function(x) x.ItemSegmentType <> Nothing AndAlso InsertSteelBlocks.InsideP(x.P01.MidPointTo(x.P02, 0.5), tw.P01, tw.P02, 1)).ToList()
                For Each sg In cs.GroupBy(Function(x) x.ItemSegmentType)
                    Dim csl = sg.ToList
                    ' All columns on a wall share one row: their Dai values are joined with "+",
                    ' e.g. "0.3+0.4", into both the label and G, and H/I take the wall's T and H.
                    ' Rectangle is dereferenced here without a null check.
                    If sg.Key = ItemSegmentType.Column Then

                        r += 1
                        Dim s00 = String.Join("+", csl.Select(Function(x) x.Rectangle.Dai.ToString(formatCoDinh, CultureInfo.InvariantCulture)))
                        ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*(" & s00 & ")*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ews.Cells(r, (3 + c)).WrapText = True
                        ews.Cells(r, (5 + c)).Value2 = WhatType(sg.Key)
                        ' A negative count makes J negative, so the item SUM deducts the column
                        ' volume.
                        ews.Cells(r, (6 + c)).Value2 = -wpf.Count

                        ews.Cells(r, (7 + c)).Value2 = "=" & s00
                        ews.Cells(r, (8 + c)).Value2 = tw.T.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                        ews.Cells(r, (9 + c)).Value2 = tw.H.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                        ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        ews.Cells(r, (10 + c)).NumberFormat = s

                        Continue For
                    End If
                    For Each cw In sg
                        r += 1
                        ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&" & (If(cw.Rectangle Is Nothing, 0, cw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ews.Cells(r, (3 + c)).WrapText = True
                        ' A group with several members numbers them from 1, e.g. the second door
                        ' becomes "Cửa 2"; a lone member gets no number.
                        ews.Cells(r, (5 + c)).Value2 = WhatType(cw.ItemSegmentType) & If(csl.Count = 1, "", " " & (1 + csl.IndexOf(cw)).ToString)
                        ews.Cells(r, (6 + c)).Value2 = -wpf.Count

                        ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (If(cw.Rectangle Is Nothing, 0, cw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture)
                        ews.Cells(r, (10 + c)).NumberFormat = s
                        If Not cw.Rectangle Is Nothing AndAlso cw.Rectangle.HasValue Then
                            ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                            ews.Cells(r, (7 + c)).Value2 = cw.Rectangle.Dai.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                            ' H takes the wall's thickness, so the deducted volume is opening
                            ' length × width × wall thickness.
                            ews.Cells(r, (8 + c)).Value2 = tw.T.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                            ews.Cells(r, (9 + c)).Value2 = cw.Rectangle.Rong.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                            ' Absolute addresses such as "$G$9" are stored on the segment so the
                            ' plaster item can link to these size cells.
                            cw.DaiAddress = ews.Cells(r, (7 + c)).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)
                            cw.RongAddress = ews.Cells(r, (9 + c)).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)
                            If cw.ItemSegmentType = ItemSegmentType.Door Then ews.Cells(r, (9 + c)).Font.Color = XlRgbColor.rgbRed
                            ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        End If
                    Next
                Next
            Next
            r += 1
        Next
        'CONG VA KETQUA
        ews.Cells(t, (11 + c)).Value2 = "=sum(r[2]c[-1]:r[" & (r - t - 1).ToString & "]c[-1])"
        rg = ews.Range(ews.Cells(t, (1 + c)), ews.Cells(r, (aa0.Length + c)))
        ExportKLSanWPF.SetBorders(rg)
        'CON SON TUONG TRONG WPF
        r += 1
        ' The second item measures plaster area, using the same layout and row-walking as the
        ' first.
        ews.Cells(r, (1 + c)).Value2 = "2"
        ews.Cells(r, (2 + c)).Value2 = "AK.21223"
        ews.Cells(r, (3 + c)).Value2 = "Trát tường trong, chiều dày trát 1,5cm, vữa XM PCB30 mác 75"
        ews.Cells(r, (4 + c)).Value2 = "m2"
        ews.Cells(r, (4 + c)).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ews.Cells(r, (4 + c)).VerticalAlignment = XlVAlign.xlVAlignCenter
        rg = ews.Range(ews.Cells(r, (1 + c)), ews.Cells(r, (aa0.Length + c)))
        rg.Font.Bold = True

        t = r
        For i As Integer = 0 To wpfs.Count - 1
            Dim wpf = wpfs(i)
            Dim g = True
            Dim r0 = r
            For Each tw In wpf.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                r += 1
                ews.Cells(r, (3 + c)).Value2 = If(g = True, "=r[0]c[2]&"":""", "Trục " & wpf.Name & " (tiếp):")
                ews.Cells(r, (3 + c)).Font.Italic = True
                ews.Cells(r, (5 + c)).Value2 = "Trục " & wpf.Name
                r += 1
                ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&" & (If(tw.Rectangle Is Nothing, 0, tw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"

                ews.Cells(r, (3 + c)).WrapText = True
                ews.Cells(r, (5 + c)).Value2 = "Tường"
                ' Count doubled for both faces; with a rectangle, the result becomes F × Dai ×
                ' Rong, with no thickness.
                ews.Cells(r, (6 + c)).Value2 = 2 * wpf.Count

                ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (If(tw.Rectangle Is Nothing, 0, tw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture)
                ews.Cells(r, (10 + c)).NumberFormat = s
                If Not tw.Rectangle Is Nothing AndAlso tw.Rectangle.HasValue Then
                    ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ews.Cells(r, (7 + c)).Value2 = tw.Rectangle.Dai.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                    ews.Cells(r, (9 + c)).Value2 = tw.Rectangle.Rong.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                    ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                End If
                g = False
                Dim cs = wpf.Items.Where(Function(x) x.ItemSegmentType <> Nothing AndAlso InsertSteelBlocks.InsideP(x.P01.MidPointTo(x.P02, 0.5), tw.P01, tw.P02, 1)).ToList()
                For Each sg In cs.GroupBy(Function(x) x.ItemSegmentType)
                    ' Columns are not deducted from the plaster area.
                    If sg.Key = ItemSegmentType.Column Then Continue For
                    Dim csl = sg.ToList

                    'TRUONG HOP THEO KICH THUOC
                    Dim lh As New List(Of String)
                    Dim lr As New List(Of String)
                    For Each cw In sg
                        r += 1
                        ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&" & (If(cw.Rectangle Is Nothing, 0, cw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ews.Cells(r, (3 + c)).WrapText = True
                        ews.Cells(r, (5 + c)).Value2 = WhatType(cw.ItemSegmentType) & If(csl.Count = 1, "", " " & (1 + csl.IndexOf(cw)).ToString)
                        ' Openings are deducted from both faces, hence −2 × count.
                        ews.Cells(r, (6 + c)).Value2 = -2 * wpf.Count

                        ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (If(cw.Rectangle Is Nothing, 0, cw.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(formatCoDinh, CultureInfo.InvariantCulture)
                        If Not cw.Rectangle Is Nothing AndAlso cw.Rectangle.HasValue Then
                            ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ews.Cells(r, (7 + c)).Value2 = "=" & cw.DaiAddress
                            ews.Cells(r, (9 + c)).Value2 = "=" & cw.RongAddress
                            lh.AddRange(New String() {cw.DaiAddress, cw.RongAddress})
                            ' lh keeps cell addresses for the reveal formula. lr keeps the values
                            ' as display text in the label, with "." swapped for the separator
                            ' captured before the override.
                            lr.AddRange(New String() {cw.Rectangle.Dai.ToString(formatCoDinh, CultureInfo.InvariantCulture).Replace(".", decimalSeparator), cw.Rectangle.Rong.ToString(formatCoDinh, CultureInfo.InvariantCulture).Replace(".", decimalSeparator)})
                            If cw.ItemSegmentType = ItemSegmentType.Door Then ews.Cells(r, (9 + c)).Font.Color = XlRgbColor.rgbBlue
                            ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                        End If
                        ews.Cells(r, (10 + c)).NumberFormat = s
                    Next
                    'TRUONG HOP THEO DALI RONG
                    If sg.Key = ItemSegmentType.Door Then
                        r += 1
                        ews.Cells(r, (3 + c)).Value2 = "=r[0]c[3]&""*(" & String.Join("+", lr) & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ews.Cells(r, (3 + c)).WrapText = True
                        ews.Cells(r, (5 + c)).Value2 = "Cạnh cửa"
                        ews.Cells(r, (6 + c)).Value2 = 2 * wpf.Count

                        ews.Cells(r, (7 + c)).Value2 = "=" & String.Join("+", lh)
                        ews.Cells(r, (9 + c)).Value2 = tw.T.ToString(formatCoDinh, CultureInfo.InvariantCulture)
                        ews.Cells(r, (10 + c)).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                        ews.Cells(r, (10 + c)).NumberFormat = s
                    End If
                Next
            Next
            r += 1
        Next 'CONG VA KETQUA
        ' Same sum formula as the first item, here over the plaster rows.
        ews.Cells(t, (11 + c)).Value2 = "=sum(r[2]c[-1]:r[" & (r - t - 1).ToString & "]c[-1])"
        rg = ews.Range(ews.Cells(t, (1 + c)), ews.Cells(r, (aa0.Length + c)))
        ExportKLSanWPF.SetBorders(rg)
        ' Thirteen widths, one for each column from A to M.
        Dim ccc As New List(Of Double)
        ccc.Add(6)
        ccc.Add(9)
        ccc.Add(47)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(8.55)
        ccc.Add(12)
        ccc.Add(12.5)

        For i = 0 To ccc.Count - 1
            ews.Columns(i + 1).ColumnWidth = ccc(i)
        Next
        ews.Rows(1).RowHeight = 50
        ews.Rows(3).RowHeight = 28
        ews.Rows(4).RowHeight = 28
        ews.Rows.AutoFit()
        Catch
            eapp.DecimalSeparator = decimalSeparator
            eapp.ThousandsSeparator = thousandsSeparator
            eapp.UseSystemSeparators = previousUseSystemSeparator
            ewbook.Close(False)
            eapp.Quit()
            Throw
        End Try
        ' On success, the separators are restored and Excel is shown with the unsaved workbook for
        ' the user to review.
        eapp.DecimalSeparator = decimalSeparator
        eapp.ThousandsSeparator = thousandsSeparator
        eapp.UseSystemSeparators = previousUseSystemSeparator

        eapp.Visible = True
    End Sub

    ''' <summary>
    ''' Maps Beam, Column, Door and Wall to their Vietnamese labels; any other value yields an empty
    ''' string.
    ''' </summary>
    Public Function WhatType(ByVal ist As ItemSegmentType) As String
        Return If(ist = ItemSegmentType.Beam, "Dầm", If(ist = ItemSegmentType.Column, "Cột", If(ist = ItemSegmentType.Door, "Cửa", If(ist = ItemSegmentType.Wall, "Tường", ""))))
    End Function
End Module
End Namespace
