' Builds an Excel quantity take-off sheet for a list of KLSanWPF entries as a run of numbered work
' items: slab, beam and column formwork, concrete and reinforcement, then plastering of slab,
' beams and columns, and a closing total row. Export moves one running row cursor r0 through all
' items and keeps an anchor r1 per item; each item writes its header on the row the cursor has
' reached, one block per entry, and a SUM into column 11 of that header row. Most cells hold
' formulas with relative R1C1 references, so column 3 shows a readable calculation and column 10
' its result. Thickness and column-height input cells are written once and their absolute
' addresses are stored on each entry's FLS; later rows link to them, so the item order matters.
' ExportCaukienTheps writes the reinforcement blocks through the shared cursor, and SetBorders
' frames each finished block.
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports Microsoft.Office.Interop

Namespace Mat_Bang_Dam
Module ExportKLSanWPF
    ''' <summary>
    ''' Starts Excel, fills the first worksheet and finally shows the window, leaving the workbook
    ''' open and unsaved. Column roles throughout: 1 item number, 2 code, 3 displayed calculation, 4
    ''' unit, 5 component name, 6 count, 7 length, 8 width, 9 height or thickness, 10 subtotal, 11
    ''' item total, 12 unit price, 13 amount.
    ''' </summary>
    Public Sub Export(wpfs As List(Of KLSanWPF), forcefull As Boolean)
        ' With forcefull set, a null or empty list ends the call before Excel is started; without
        ' it the call carries on, and an empty list then yields a sheet with only the title and
        ' header rows.
        If forcefull AndAlso (wpfs Is Nothing OrElse Not wpfs.Any) = True Then Return
        Dim data As New List(Of List(Of String))

        ' Missing.Value stands for an omitted optional argument in the COM calls below
        ' (Workbooks.Add, AddressLocal).
        Dim misValue As Object = Missing.Value
        ' A new Excel instance is started on every call.
        Dim ex = New Excel.Application()
        Dim wb = ex.Workbooks.Add(misValue)
        ex.StandardFont = "Times New Roman"
        ex.StandardFontSize = 11

        Dim ws As Excel.Worksheet
        ws = wb.Worksheets(1)
        ws.Name = "Khoi luong"
        ' c0 and r0 are 1-based Excel column and row indexes; r0 is the row cursor that every
        ' section below advances.
        Dim c0 = 1, r0 = 1
        Dim title0 = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
        ' Tab-separated labels for the first header row; the six empty fields after "Khối lượng"
        ' keep all 13 fields aligned with columns 1 to 13, so "Đơn giá" lands in column 12 and
        ' "Thành tiền" in column 13.
        Dim titles = "STT" & vbTab & "Mã hiệu" & vbTab & "Nội dung công việc" & vbTab & "Đơn vị" & vbTab & "Khối lượng" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Đơn giá" & vbTab & "Thành tiền"
        ' Labels for the second header row, also 13 fields; its empty fields mark columns 1 to 4,
        ' 12 and 13, whose header cells are merged over both rows, while fields 5 to 11 name the
        ' quantity sub-columns.
        Dim titles2 = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "Cấu kiện" & vbTab & "Số lượng" & vbTab & "Dài" & vbTab & "Rộng" & vbTab & "Cao" & vbTab & "Cộng" & vbTab & "Tổng" & vbTab & vbTab & ""

        ' StringSplitOptions.None keeps the empty fields that the alignment and the merge test
        ' depend on; arrtitle2 must be at least as long as arrtitle because the first loop indexes
        ' it with arrtitle's index.
        Dim arrtitle = titles.Split(New String() {vbTab}, StringSplitOptions.None)
        Dim arrtitle2 = titles2.Split(New String() {vbTab}, StringSplitOptions.None)

        ws.Cells(r0, c0).Value2 = title0
        ' The title spans columns 1 to 13, the same width as the header rows and the column-width
        ' list.
        Dim rg = ws.Range(ws.Cells(1, 1), ws.Cells(1, 13))
        rg.Font.Bold = True
        rg.Font.Size = 16
        rg.Merge()
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        ' Two steps leave row 2 blank, so the header starts on row 3.
        r0 = r0 + 1
        r0 = r0 + 1

        rg = ws.Range(ws.Cells(3, 1), ws.Cells(4, 13))
        rg.Font.Bold = True
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter
        SetBorders(rg)

        ' Columns 5 to 11 of row 3 become one group cell above the seven sub-column labels of row
        ' 4.
        rg = ws.Range(ws.Cells(3, 5), ws.Cells(3, 11))
        rg.Merge()
        rg.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter

        For i = 0 To arrtitle.Length - 1
            ws.Cells(r0, c0 + i).Value2 = arrtitle(i)
            ' An empty second-row label means the column has no sub-heading, so rows 3 and 4 of
            ' that column merge into a single cell.
            If arrtitle2(i) = "" Then ' Merge theo cột
                ws.Range(ws.Cells(r0, c0 + i), ws.Cells(r0 + 1, c0 + i)).Merge()
            End If
            ws.Cells(r0, c0 + i).WrapText = True
        Next

        r0 = r0 + 1
        c0 = 1
        ' Row 4 receives only the non-empty sub-labels, which fall in columns 5 to 11.
        For i = 0 To arrtitle2.Length - 1
            If arrtitle2(i) <> "" Then
                ws.Cells(r0, c0 + i).Value2 = arrtitle2(i)
            End If
        Next

        ' The cursor now stands on row 5, the first row below the header.
        r0 = r0 + 1

        '1. Ván khuôn sàn mái
        '2. Bê tông sàn mái
        '3. Thép sàn mái
        '4. Ván khuôn xà dầm 
        '5. Bê tông xà dầm, giằng
        '6. Cốt thép xà dầm
        '7. Ván khuôn cột, vuông,chữ nhật
        '8. Bê tông cột
        '9. Cốt thép cột
        '10. Trát, bả sàn
        '11. Trát, bả, lăn sơn dầm
        '12. Trát trụ cột (Khối lượng trát trụ cột)

        Dim bUsingFullFloorConcrete = GetSetting("MBD", "XTL_SXCAD", "UsingFloorConcrete", "Yes").IsTrue
        EDs.Princ("UsingFullFloorConcrete=" & bUsingFullFloorConcrete, "")
        ' The user's separator settings are captured so they can be put back at the end; meanwhile
        ' Excel uses "." as decimal mark and "," as thousands mark for the numeric text and
        ' formula literals written below.
        Dim use_rvt = ex.UseSystemSeparators
        Dim dvt = ex.DecimalSeparator
        Dim dvn = ex.ThousandsSeparator
        ex.DecimalSeparator = "."
        ex.ThousandsSeparator = ","
        ex.UseSystemSeparators = False
        ' Both formats print up to three decimals and drop trailing zeros: 12.34567 gives "12.346"
        ' and 5.0 gives "5"; the strings end up as cell text or as number literals inside
        ' formulas.
        Dim m3PrecisionFormat = "0.###"
        Dim m2PrecisionFormat = "0.###"

        ' r1 holds the row just below the current item's header, so r1 - 1 is the header row that
        ' receives the item total.
        Dim r1 = r0
        ' The twelve items are written only when the list has at least one entry.
        If wpfs.Any = True Then
            '1. Ván khuôn sàn mái
            r0 = 5
            ' Item 1, slab formwork, is placed on row 5 regardless of the cursor; its header row
            ' carries number, code, description and unit, and column 11 of this row later gets the
            ' item total.
            ws.Cells(r0, 1).Value2 = "1"
            ws.Cells(r0, 2).Value2 = "AF.81151"
            ws.Cells(r0, 3).Value2 = "Ván khuôn gỗ. Ván khuôn sàn mái"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter
            r0 = r0 + 1

            ' r1 is set once per item, before the entry loop, so each entry's SUM starts at the
            ' same row and the last one written covers the whole item.
            r1 = r0
            For Each a In wpfs
                ' Entry name row: column 3 shows the name from column 5 followed by a colon; the
                ' row has no subtotal of its own.
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name
                r0 = r0 + 1
                ' Slab-edge row: column 3 echoes the column 10 subtotal, and column 5 labels the
                ' row with the entry name plus ".0".
                ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                ws.Cells(r0, 3).WrapText = True
                ws.Cells(r0, 5).Value2 = "=r[-1]c[0]&"".0"""
                ws.Cells(r0, 6).Value2 = 1
                ' Outline perimeter scaled by 0.001 into metres; with no outline curve the length
                ' is 0, so the row still appears with a zero subtotal.
                ws.Cells(r0, 7).Value2 = (0.001 * If(a.FLS.Curve Is Nothing, 0, Curves.Length(a.FLS.Curve))).ToString(m2PrecisionFormat)

                ' cộng
                ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                ' The default subtotal is thickness times perimeter (column 9 times column 7);
                ' with a rectangle the row turns into 2 × (length + width) × thickness, e.g. 6 and
                ' 4 with thickness 0.12 give 2 × 10 × 0.12 = 2.4 m2.
                If a.FLS.Rectangle IsNot Nothing AndAlso a.FLS.Rectangle.HasValue = True Then
                    ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 6).Value2 = 2
                    ws.Cells(r0, 7).Value2 = a.FLS.Rectangle.Dai
                    ws.Cells(r0, 8).Value2 = a.FLS.Rectangle.Rong
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"
                End If

                ' A thickness above 10 is treated as millimetres and scaled: 120 becomes 0.12,
                ' while 0.12 stays as it is; italics mark this as the entry's thickness input
                ' cell.
                ws.Cells(r0, 9).Value2 = If(a.FLS.Thick > 10, a.FLS.Thick * 0.001, a.FLS.Thick)
                ws.Cells(r0, 9).Font.Italic = True
                ' The absolute address (such as $I$7) is stored on the entry so the opening rows
                ' here and items 2 and 4 link to this one cell, and editing it recalculates all of
                ' them.
                a.FLS.ThickAddress = ws.Cells(r0, 9).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)

                ' One row per LTS element, labelled "LT.1", "LT.2" and so on by list position;
                ' IndexOf returns the first match, so a repeated element repeats its number.
                ' Subtotal is thickness × perimeter, or thickness × 2 × (length + width) when
                ' dimensions are known.
                For Each l In a.FLS.LTS
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = "LT." & (1 + a.FLS.LTS.IndexOf(l)).ToString
                    ws.Cells(r0, 6).Value2 = 1
                    ws.Cells(r0, 7).Value2 = (0.001 * Curves.Length(l.Curve)).ToString(m2PrecisionFormat)
                    ' Links to the thickness cell through its stored address; the numeric fallback
                    ' is used only when that address is empty.
                    ws.Cells(r0, 9).Value2 = If(a.FLS.ThickAddress <> "", "=" & a.FLS.ThickAddress, If(a.FLS.Thick > 10, a.FLS.Thick * 0.001, a.FLS.Thick).ToString)
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                    If l.HasValue Then
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 6).Value2 = 2
                        ws.Cells(r0, 7).Value2 = l.Dai.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 8).Value2 = l.Rong.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])"
                    End If
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                Next
                For Each l In a.FLS.Floors
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = l.Name
                    ws.Cells(r0, 6).Value2 = l.Count
                    ' Floor piece: count times plan area, the area scaled from mm2 to m2 by
                    ' 0.000001 and embedded as a literal (24000000 becomes "24"); with a rectangle
                    ' it becomes count × length × width from columns 6 to 8.
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*" & (0.000001 * l.Curve.Area).ToString(m2PrecisionFormat)
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    If l.Rectangle IsNot Nothing AndAlso l.Rectangle.HasValue = True Then
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 7).Value2 = l.Rectangle.Dai.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 8).Value2 = l.Rectangle.Rong.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    End If
                Next
                ' SUM into column 11 of the header row, from r1 + 1 (skipping the first name row)
                ' down to the current row. With header row 5, r1 = 6 and r0 = 10 it reads
                ' =sum(r[2]c[-1]:r[5]c[-1]), rows 7 to 10 of column 10; each entry rewrites it.
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                ' Steps past the block; the next entry's name row, or after the loop the next
                ' item's header, is written here.
                r0 = r0 + 1
            Next

            ' Frames the block from the item header row down to r0, the row on which the next item
            ' header is written.
            Dim rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)


            ' // Bê tông sàn mái
            ws.Cells(r0, 1).Value2 = "2"
            ' Item 2, slab concrete in m3; its layout depends on the registry setting read
            ' earlier.
            ws.Cells(r0, 2).Value2 = "AF.12412"
            ws.Cells(r0, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông sàn mái, đá 1x2, mác 200, PCB30"
            ws.Cells(r0, 4).Value2 = "m3"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name

                ' Full-slab mode: one row per entry, gross slab area less openings, times
                ' thickness.
                If bUsingFullFloorConcrete = True Then
                    r0 = r0 + 1
                    ' Count is fixed at 1 and column 9 links to the thickness cell written by item
                    ' 1, so item 1 has to be written first.
                    ws.Cells(r0, 6).Value2 = 1
                    ws.Cells(r0, 9).Value2 = "=" & a.FLS.ThickAddress
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    If a.FLS.LTS.Any Then
                        ' s0 is the opening-area expression: length*width for openings with
                        ' dimensions, otherwise curve area in m2; two openings give e.g.
                        ' "1*1+0.5*2".
                        Dim s0 = String.Join("+", a.FLS.LTS.Select(Function(x) If(x.HasValue, x.Dai.ToString(m2PrecisionFormat) & "*" & x.Rong.ToString(m2PrecisionFormat), (x.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat))))
                        ' With more than one opening the parentheses subtract the whole sum,
                        ' "6*4-(1*1+0.5*2)", instead of only the first term.
                        If a.FLS.LTS.Count > 1 Then s0 = "(" & s0 & ")"
                        If a.FLS.Rectangle IsNot Nothing AndAlso a.FLS.Rectangle.HasValue Then
                            ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*(""&" & a.FLS.Rectangle.Dai.ToString(m2PrecisionFormat) & "&""*""&" & a.FLS.Rectangle.Rong.ToString(m2PrecisionFormat) & "&""-" & s0 & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ' Rectangle dimensions go in as literals and columns 7 and 8 stay
                            ' empty; rectangle 6 × 4, one 1 × 1 opening and thickness 0.1 give 1 ×
                            ' (24 - 1) × 0.1 = 2.3 m3.
                            ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*(" & a.FLS.Rectangle.Dai.ToString(m2PrecisionFormat) & "*" & a.FLS.Rectangle.Rong.ToString(m2PrecisionFormat) & "-" & s0 & ")*r[0]c[-1]"
                        Else
                            ' With neither a rectangle nor an outline curve the row keeps only
                            ' count and thickness and gets no subtotal.
                            If a.FLS.Curve IsNot Nothing Then
                                ws.Cells(r0, 3).Value2 = "=""(" & (a.FLS.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat) & "-" & s0 & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                                ws.Cells(r0, 10).Value2 = "=(" & (a.FLS.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat) & "-" & s0 & ")*r[0]c[-1]"
                            End If
                        End If
                    Else
                        ' No openings: count × length × width × thickness from the rectangle, or
                        ' outline area × thickness.
                        If a.FLS.Rectangle IsNot Nothing AndAlso a.FLS.Rectangle.HasValue Then
                            ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(r0, 7).Value2 = a.FLS.Rectangle.Dai.ToString(m2PrecisionFormat)
                            ws.Cells(r0, 8).Value2 = a.FLS.Rectangle.Rong.ToString(m2PrecisionFormat)
                            ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        Else
                            If a.FLS.Curve IsNot Nothing Then
                                ws.Cells(r0, 3).Value2 = "=" & (a.FLS.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                                ws.Cells(r0, 10).Value2 = "=" & (a.FLS.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat) & "*r[0]c[-1]"
                            End If
                        End If
                    End If
                Else
                    ' Per-piece mode: each floor piece gives count × thickness × area (m2
                    ' literal), the thickness linked to item 1's cell or taken from Thickm when no
                    ' address is stored.
                    For Each l In a.FLS.Floors
                        r0 = r0 + 1
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&" & (l.Curve.Area * 0.001 * 0.001).ToString(m2PrecisionFormat) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 5).Value2 = l.Name
                        ws.Cells(r0, 6).Value2 = l.Count
                        ws.Cells(r0, 9).Value2 = If(a.FLS.ThickAddress <> "", "=" & a.FLS.ThickAddress, a.FLS.Thickm.ToString)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (l.Curve.Area * 0.001 * 0.001).ToString(m2PrecisionFormat)
                        ws.Cells(r0, 10).NumberFormat = "0.00#"
                        If l.Rectangle IsNot Nothing AndAlso l.Rectangle.HasValue = True Then
                            ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(r0, 7).Value2 = l.Rectangle.Dai.ToString(m2PrecisionFormat)
                            ws.Cells(r0, 8).Value2 = l.Rectangle.Rong.ToString(m2PrecisionFormat)
                            ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        End If
                    Next
                End If

                ' Same SUM scheme as item 1.
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)


            ' // Thep
            ws.Cells(r0, 1).Value2 = "3"
            ws.Cells(r0, 2).Value2 = "AF.61711"
            ws.Cells(r0, 3).Value2 = "Công tác gia công lắp dựng cốt thép. Cốt thép sàn mái, đường kính cốt thép <=10mm"
            ws.Cells(r0, 4).Value2 = "kg"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                Dim s = a.ThepSan
                ' Item 3, slab reinforcement: the helper moves the shared r0 by reference and
                ' rewrites the item total on each call.
                ExportCaukienTheps(s, ws, r0, r1, a)
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            'Dam
            ' // Ván khuôn dầm, giằng
            ws.Cells(r0, 1).Value2 = "4"
            ' Item 4, beam formwork; beams are listed by name, and a beam with no Items gets only
            ' its name row.
            ws.Cells(r0, 2).Value2 = "AF.81141"
            ws.Cells(r0, 3).Value2 = "Ván khuôn gỗ. Ván khuôn xà dầm, giằng"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name
                For Each b In a.FLS.Beams.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    ' Single-segment beam: a side row for both faces and a bottom row. Count 2,
                    ' length 5, depth 400, thickness cell 0.1 and width 200 give sides 2 × 2 × 5 ×
                    ' 0.3 = 6 m2 and bottom 2 × 5 × 0.2 = 2 m2.
                    If b.Items.Count = 1 Then
                        r0 = r0 + 1
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*2*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ' The doubled count is a formula, so column 6 shows count × 2 for the two
                        ' side faces.
                        ws.Cells(r0, 6).Value2 = "=" & b.Count & "*2"
                        ws.Cells(r0, 7).Value2 = "=" & String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat)))
                        ' Side height is the depth in metres less the linked slab-thickness cell.
                        ws.Cells(r0, 8).Value2 = "=" & (b.H * 0.001) & "-" & a.FLS.ThickAddress
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"

                        r0 = r0 + 1
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 8).Value2 = (b.B * 0.001)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"

                    ElseIf b.Items.Count > 1 Then
                        r0 = r0 + 1
                        ' Multi-segment beam: s1 adds length × (depth - Thickm) per segment, so
                        ' column 7 already holds an area and column 10 is count × 2 × that; here
                        ' the thickness is a plain value, not a link.
                        Dim s1 = String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat) & "*" & (x.H * 0.001 - a.FLS.Thickm).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*2*(" & s1 & ") = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = "=" & b.Count & "*2"
                        ws.Cells(r0, 7).Value2 = "=" & s1
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"

                        r0 = r0 + 1
                        ' Bottom row: s2 adds length × width per segment, and column 10 is count ×
                        ' s2.
                        Dim s2 = String.Join("+", b.Items.Select(Function(x) ((Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat) & "*" & (x.B * 0.001).ToString)))
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*(" & s2 & ") = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & s2
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                    End If
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' // Bê tông xà dầm, giằng
            ws.Cells(r0, 1).Value2 = "5"
            ' Item 5, beam concrete; segment lengths come from Curve here rather than CurveVK.
            ws.Cells(r0, 2).Value2 = "AF.12312"
            ws.Cells(r0, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông xà dầm, giằng nhà, chiều cao <= 6m, đá 1x2, mác 200, PCB30"
            ws.Cells(r0, 4).Value2 = "m3"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name

                For Each b In a.FLS.Beams.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    If b.Items.Count = 1 Then
                        r0 = r0 + 1

                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.Curve) * 0.001).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 8).Value2 = (b.B * 0.001)
                        ' In full-slab mode the slab thickness is taken off the depth, because
                        ' item 2 then computes the slab over its whole area: depth 400 with Thickm
                        ' 0.1 gives 400 - 100 = 300, i.e. 0.3 m.
                        ws.Cells(r0, 9).Value2 = (If(bUsingFullFloorConcrete, b.H - a.FLS.Thickm * 1000, b.H) * 0.001)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        ws.Cells(r0, 10).NumberFormat = "0.00#"
                    ElseIf b.Items.Count > 1 Then
                        r0 = r0 + 1
                        ' Multi-segment beam: s1 adds length × width × depth per segment, and
                        ' column 10 is count × s1.
                        Dim s1 = String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.Curve) * 0.001).ToString(m2PrecisionFormat) & "*" & (x.B * 0.001) & "*" & (If(bUsingFullFloorConcrete, x.H - a.FLS.Thickm * 1000, x.H) * 0.001)))
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*(" & s1 & ") = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & s1
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                        ws.Cells(r0, 10).NumberFormat = "0.00#"
                    End If
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"

                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)


            ' // Cốt thép xà dầm
            ws.Cells(r0, 1).Value2 = "6"
            ws.Cells(r0, 2).Value2 = "AF.615.."
            ws.Cells(r0, 3).Value2 = "Công tác gia công lắp dựng cốt thép. Cốt thép xà dầm, giằng, đường kính cốt thép ..., chiều cao <= 6m"
            ws.Cells(r0, 4).Value2 = "kg"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                Dim s = a.ThepDam
                ExportCaukienTheps(s, ws, r0, r1, a)
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            'Cot
            ' // Ván khuôn cột, cột vuông, chữ nhật
            ws.Cells(r0, 1).Value2 = "7"
            ' Item 7, column formwork: one row per column, ordered by name.
            ws.Cells(r0, 2).Value2 = "AF.81132"
            ws.Cells(r0, 3).Value2 = "Ván khuôn gỗ. Ván khuôn cột, cột vuông, chữ nhật"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name

                For Each b In a.FLS.Columns.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 6).Value2 = b.Count
                    ' This cross-section area in column 10 is replaced by the formula written at
                    ' the end of the loop body.
                    ws.Cells(r0, 10).Value2 = (b.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat)
                    ws.Cells(r0, 10).NumberFormat = "0.00#"

                    ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*2*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 7).Value2 = b.B * 0.001

                    ws.Cells(r0, 8).Value2 = b.H * 0.001
                    If a.FLS.HeightAddress = "" Then
                        ' Height from the text box: below 10 it is taken as metres, otherwise as
                        ' millimetres ("3.6" and "3600" both give 3.6); text that fails to parse
                        ' gives 0.
                        ws.Cells(r0, 9).Value2 = If(Maths.ToDouble(a.tbChieuCaoCot.Text, 0) < 10, Maths.ToDouble(a.tbChieuCaoCot.Text, 0), Maths.ToDouble(a.tbChieuCaoCot.Text, 0) * 0.001)
                        ws.Cells(r0, 9).Font.Italic = True
                        ' The stored address makes later columns of this entry, item 8 and item 12
                        ' link to this single height cell.
                        a.FLS.HeightAddress = ws.Cells(r0, 9).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)
                    Else
                        ws.Cells(r0, 9).Value2 = "=" & a.FLS.HeightAddress
                    End If

                    ' Formwork = count × 2 × (width + depth) × height: 4 × 2 × (0.2 + 0.3) × 3.6 =
                    ' 14.4 m2.
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*2*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' // Bê tông cột
            ws.Cells(r0, 1).Value2 = "8"
            ws.Cells(r0, 2).Value2 = "AF.12212"
            ws.Cells(r0, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông cột, tiết diện cột <= 0,1m2, chiều cao <= 6m, đá 1x2, mác 200, PCB30"
            ws.Cells(r0, 4).Value2 = "m3"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name

                For Each b In a.FLS.Columns.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 6).Value2 = b.Count
                    ' This area is overwritten by the volume formula a few lines down.
                    ws.Cells(r0, 10).Value2 = (b.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat)

                    ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 7).Value2 = b.B * 0.001
                    ws.Cells(r0, 8).Value2 = b.H * 0.001
                    ' Links to the height cell from item 7, which must therefore run first; volume
                    ' = count × width × depth × height.
                    ws.Cells(r0, 9).Value2 = "=" & a.FLS.HeightAddress
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' // Thép cột
            ws.Cells(r0, 1).Value2 = "9"
            ws.Cells(r0, 2).Value2 = "AF.614.."
            ws.Cells(r0, 3).Value2 = "Công tác gia công lắp dựng cốt thép cột, đường kính cốt thép..."
            ws.Cells(r0, 4).Value2 = "kg"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                Dim s = a.ThepCot
                ExportCaukienTheps(s, ws, r0, r1, a)
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)


            ' // Trát, bả sàn
            ws.Cells(r0, 1).Value2 = "10"
            ' Item 10, ceiling plaster, repeats item 1's layout but writes a new thickness cell
            ' for each entry.
            ws.Cells(r0, 2).Value2 = "TRS"
            ws.Cells(r0, 3).Value2 = "Khối lượng trát, bả, lăn sơn trần"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name
                r0 = r0 + 1
                ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                ws.Cells(r0, 3).WrapText = True
                ws.Cells(r0, 5).Value2 = "=r[-1]c[0]&"".0"""
                ws.Cells(r0, 6).Value2 = 1
                ws.Cells(r0, 7).Value2 = (0.001 * If(a.FLS.Curve Is Nothing, 0, Curves.Length(a.FLS.Curve))).ToString(m2PrecisionFormat)

                ' cộng
                ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                If a.FLS.Rectangle IsNot Nothing AndAlso a.FLS.Rectangle.HasValue = True Then
                    ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 6).Value2 = 2
                    ws.Cells(r0, 7).Value2 = a.FLS.Rectangle.Dai
                    ws.Cells(r0, 8).Value2 = a.FLS.Rectangle.Rong
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"
                End If

                ws.Cells(r0, 9).Value2 = If(a.FLS.Thick > 10, a.FLS.Thick * 0.001, a.FLS.Thick)
                ws.Cells(r0, 9).Font.Italic = True
                ' ThickAddress now points at this item's cell, so item 11's beam side heights link
                ' here instead of to item 1.
                a.FLS.ThickAddress = ws.Cells(r0, 9).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)

                For Each l In a.FLS.LTS
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = "LT." & (1 + a.FLS.LTS.IndexOf(l)).ToString
                    ws.Cells(r0, 6).Value2 = 1
                    ws.Cells(r0, 7).Value2 = (0.001 * Curves.Length(l.Curve)).ToString(m2PrecisionFormat)
                    ws.Cells(r0, 9).Value2 = If(a.FLS.ThickAddress <> "", "=" & a.FLS.ThickAddress, If(a.FLS.Thick > 10, a.FLS.Thick * 0.001, a.FLS.Thick).ToString)
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                    If l.HasValue Then
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 6).Value2 = 2
                        ws.Cells(r0, 7).Value2 = l.Dai.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 8).Value2 = l.Rong.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-1]*r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])"
                    End If
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                Next
                For Each l In a.FLS.Floors
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = l.Name
                    ws.Cells(r0, 6).Value2 = l.Count
                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*" & (0.000001 * l.Curve.Area).ToString(m2PrecisionFormat)
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    If l.Rectangle IsNot Nothing AndAlso l.Rectangle.HasValue = True Then
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 7).Value2 = l.Rectangle.Dai.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 8).Value2 = l.Rectangle.Rong.ToString(m2PrecisionFormat)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    End If
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' // Trát, bả, lăn sơn dầm
            ws.Cells(r0, 1).Value2 = "11"
            ' Item 11, beam plaster, repeats item 4's area rows.
            ws.Cells(r0, 2).Value2 = "TRD"
            ws.Cells(r0, 3).Value2 = "Khối lượng trát, bả, lăn sơn dầm"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name

                For Each b In a.FLS.Beams.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 10).NumberFormat = "0.00#"
                    If b.Items.Count = 1 Then
                        r0 = r0 + 1
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*2*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = "=" & b.Count & "*2"
                        ws.Cells(r0, 7).Value2 = "=" & String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 8).Value2 = "=" & (b.H * 0.001) & "-" & a.FLS.ThickAddress
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"

                        r0 = r0 + 1
                        ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 8).Value2 = (b.B * 0.001)
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"

                    ElseIf b.Items.Count > 1 Then
                        r0 = r0 + 1
                        Dim s1 = String.Join("+", b.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat) & "*" & (x.H * 0.001 - a.FLS.Thickm).ToString(m2PrecisionFormat)))
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*2*(" & s1 & ") = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = "=" & b.Count & "*2"
                        ws.Cells(r0, 7).Value2 = "=" & s1
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"

                        r0 = r0 + 1
                        Dim s2 = String.Join("+", b.Items.Select(Function(x) ((Curves.Length(x.CurveVK) * 0.001).ToString(m2PrecisionFormat) & "*" & (x.B * 0.001).ToString)))
                        ws.Cells(r0, 3).Value2 = "=" & b.Count & "&""*(" & s2 & ") = ""&r[0]c[7]"
                        ws.Cells(r0, 3).WrapText = True
                        ws.Cells(r0, 6).Value2 = b.Count
                        ws.Cells(r0, 7).Value2 = "=" & s2
                        ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                    End If
                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"

                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' // Trát trụ cột
            ws.Cells(r0, 1).Value2 = "12"
            ' Item 12, column plaster, mirrors item 7; the height address is already stored, so
            ' every row links to item 7's height cell.
            ws.Cells(r0, 2).Value2 = "TRC"
            ws.Cells(r0, 3).Value2 = "Khối lượng trát, bả, lăn sơn cột"
            ws.Cells(r0, 4).Value2 = "m2"
            ws.Cells(r0, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ws.Cells(r0, 4).VerticalAlignment = XlVAlign.xlVAlignCenter

            r0 = r0 + 1
            r1 = r0
            For Each a In wpfs
                ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(r0, 5).Value2 = a.FLS.Name
                For Each b In a.FLS.Columns.OrderBy(Function(x) x.Name)
                    r0 = r0 + 1
                    ws.Cells(r0, 3).WrapText = True
                    ws.Cells(r0, 5).Value2 = b.Name
                    ws.Cells(r0, 6).Value2 = b.Count
                    ws.Cells(r0, 10).Value2 = (b.Curve.Area * 0.001 * 0.001).ToString(m3PrecisionFormat)
                    ws.Cells(r0, 10).NumberFormat = "0.00#"

                    ws.Cells(r0, 3).Value2 = "=r[0]c[3]&""*2*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(r0, 7).Value2 = b.B * 0.001

                    ws.Cells(r0, 8).Value2 = b.H * 0.001
                    If a.FLS.HeightAddress = "" Then
                        ws.Cells(r0, 9).Value2 = If(Maths.ToDouble(a.tbChieuCaoCot.Text, 0) < 10, Maths.ToDouble(a.tbChieuCaoCot.Text, 0), Maths.ToDouble(a.tbChieuCaoCot.Text, 0) * 0.001)
                        ws.Cells(r0, 9).Font.Italic = True
                        a.FLS.HeightAddress = ws.Cells(r0, 9).AddressLocal(True, True, XlReferenceStyle.xlA1, misValue, misValue)
                    Else
                        ws.Cells(r0, 9).Value2 = "=" & a.FLS.HeightAddress
                    End If

                    ws.Cells(r0, 10).Value2 = "=r[0]c[-4]*2*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"

                Next
                ws.Cells(r1 - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - r1 + 1).ToString & "]c[-1])"
                r0 = r0 + 1
            Next
            rg0 = ws.Range(ws.Cells(r1 - 1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)

            ' Closing row: r1 marks the row after the last block, and r0 moves one row further.
            r1 = r0
            r0 = r0 + 1
            ws.Cells(r0, 3).Value2 = "Cộng"
            ws.Cells(r0, 3).Font.Bold = True
            ' Sums column 13 from row 5 down to two rows above; with r0 = 60 the offset is 0 - 60
            ' + 5 = -55, so rows 5 to 58.
            ws.Cells(r0, 13).Value2 = "=sum(r[-2]c[0]:r[" & (0 - r0 + 5).ToString & "]c[0])"
            ws.Cells(r0, 13).Font.Bold = True
            rg0 = ws.Range(ws.Cells(r1, 1), ws.Cells(r0, arrtitle.Length))
            SetBorders(rg0)
        End If

        ' Thirteen widths in character units, one per column 1 to 13; column 3 is the widest to
        ' hold descriptions and calculation text.
        Dim cWidths As New List(Of Double)
        cWidths.Add(6.0)
        cWidths.Add(9.0)
        cWidths.Add(47.0)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 8.55)
        cWidths.Add(1 * 12.0)
        cWidths.Add(12.5)

        For i = 0 To cWidths.Count - 1
            ws.Columns(i + 1).ColumnWidth = cWidths(i)
        Next
        ' AutoFit runs first and the fixed heights for the title and header rows are set
        ' afterwards, so the autofit does not replace them.
        ws.Rows.AutoFit()
        ws.Rows(1).RowHeight = 50
        ws.Rows(3).RowHeight = 28
        ws.Rows(4).RowHeight = 28

        ' Puts back the separator settings captured before the items were written.
        ex.DecimalSeparator = dvt
        ex.ThousandsSeparator = dvn
        ex.UseSystemSeparators = use_rvt
        ' Showing the window hands the workbook to the user; nothing here saves or closes it.
        ex.Visible = True
    End Sub

    ''' <summary>
    ''' Writes one reinforcement block for one entry, a name row and three diameter-range rows, then
    ''' rewrites the item total. r0 is ByRef so the caller's cursor ends up past the block; rlast is
    ''' the caller's r1, the row below the item header.
    ''' </summary>
    Public Sub ExportCaukienTheps(Caukien As CauKienInfor, ws As Microsoft.Office.Interop.Excel.Worksheet, ByRef r0 As Integer, rlast As Integer, wpf As KLSanWPF)
        ' A null Caukien becomes an empty local object so the rows are still written; a null
        ' Steels list is replaced on the object itself.
        If Caukien Is Nothing Then Caukien = New CauKienInfor
        If Caukien.Steels Is Nothing Then Caukien.Steels = New List(Of SteelInfor)
        ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
        ws.Cells(r0, 5).Value2 = wpf.FLS.Name
        r0 = r0 + 1
        ws.Cells(r0, 3).Value2 = "=""Thép d<=10: ""&r[0]c[7]"
        ' The values from DocBangTongHopThep go into column 10 as they are, under the labels
        ' d<=10, 10<=d<=18 and d>=18.
        ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D10(Caukien.Steels)

        r0 = r0 + 1
        ws.Cells(r0, 3).Value2 = "=""Thép 10<=d<=18: ""&r[0]c[7]"
        ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D18(Caukien.Steels)

        r0 = r0 + 1
        ws.Cells(r0, 3).Value2 = "=""Thép d>=18: ""&r[0]c[7]"
        ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D18p(Caukien.Steels)

        ' Same SUM as in Export, from rlast + 1 down to the last diameter row; each call rewrites
        ' it, so the last call covers the whole item.
        ws.Cells(rlast - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (r0 - rlast + 1).ToString & "]c[-1])"
        ' Leaves r0 on the next entry's name row or on the next item's header row.
        r0 = r0 + 1
    End Sub
    ''' <summary>
    ''' Draws continuous lines on every cell edge of the range, then thickens its four outer edges
    ''' so each block gets a heavy frame.
    ''' </summary>
    Public Sub SetBorders(rg As Range)
        rg.Cells.Borders.LineStyle = XlLineStyle.xlContinuous
        With rg.Cells.Borders
            .Item(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlThick
            .Item(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlThick
            .Item(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlThick
            .Item(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlThick
        End With
    End Sub
End Module
End Namespace
