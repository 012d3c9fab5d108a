' Builds an Excel quantity take-off sheet for one or more slab panels. Each panel is a KLSanWPF
' whose FLS holds the outline, openings (LTS), floor pieces, beams and columns, and whose ThepSan,
' ThepDam and ThepCot hold steel lists. Export starts Excel through COM interop, writes a two-row
' header, then twelve numbered sections in a fixed order: formwork, concrete and steel for slab,
' beams and columns, then plastering of ceiling, beams and columns, with one block of rows per
' panel. Quantities are formulas in column 10, column 3 repeats the arithmetic as text, and each
' section total lands in column 11 of its numbered row. FLS.ThickAddress carries state between
' sections, so their order matters.
Namespace Mat_Bang_Dam
Module ExportKLSanWPF
    ''' <summary>
    ''' Fills one new workbook and leaves Excel visible with it; nothing is saved or returned. With
    ''' forcefull set, a null or empty list ends the call before Excel is started. Without it, an
    ''' empty list still produces a sheet that holds only the title and the header rows.
    ''' </summary>
    Sub Export(WPFs As List(Of KLSanWPF), forcefull As Boolean)
        If forcefull = True Then
            If WPFs Is Nothing OrElse Not WPFs.Any Then Exit Sub
        End If
        Dim DSLine As New List(Of List(Of String))
        Dim app As Microsoft.Office.Interop.Excel.Application
        Dim wb As Microsoft.Office.Interop.Excel.Workbook
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        ' Missing.Value stands for an omitted optional COM argument. It is reused for
        ' Workbooks.Add and for the last two arguments of AddressLocal.
        Dim objOpt As Object = System.Reflection.Missing.Value
        app = New Microsoft.Office.Interop.Excel.Application
        wb = app.Workbooks.Add(objOpt)
        app.StandardFont = "Times New Roman"
        app.StandardFontSize = 11

        ws = CType(wb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
        ws.Name = "Khoi luong"

        ' row and col are 1-based sheet coordinates. row is the cursor every section advances, so
        ' each write below depends on the increments made before it.
        Dim row As Integer = 1
        Dim col As Integer = 1

        Dim title As String = "BẢNG TỔNG HỢP KHỐI LƯỢNG"

        ' Splitting on tabs gives 13 entries, one for each column A to M. The six empty entries
        ' after Khối lượng fall on F3 to K3, which are merged with E3 below, so that heading spans
        ' the seven sub-columns E to K.
        Dim heads As String = "STT" & vbTab &
                   "Mã hiệu" & vbTab &
                   "Nội dung công việc" & vbTab &
                   "Đơn vị" & vbTab &
                   "Khối lượng" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab &
                   "Đơn giá" & vbTab &
                   "Thành tiền"
        ' Row-4 sub-headings, aligned index by index with heads. Entries 4 to 10 name columns E to
        ' K (component, count, length, width, height, row sum, total). An empty entry marks a
        ' column whose header is merged down over rows 3 and 4. It must split into at least as
        ' many entries as heads, because the loop below indexes both with the same i.
        Dim heads2 As String = vbTab & vbTab & vbTab & vbTab &
                                   "Cấu kiện" & vbTab &
                                   "Số lượng" & vbTab &
                                   "Dài" & vbTab &
                                   "Rộng" & vbTab &
                                   "Cao" & vbTab &
                                   "Cộng" & vbTab &
                                   "Tổng" & vbTab & vbTab

        Dim rg As Microsoft.Office.Interop.Excel.Range

        ' The title goes into A1, and A1:M1 is merged so it is centred across all 13 columns.
        ws.Cells(row, col).Value2 = title
        rg = ws.Range("A1", "M1")
        rg.Font.Bold = True
        rg.Font.Size = 16
        rg.Merge()
        rg.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ' Two steps leave row 2 blank and put the header on row 3.
        row += 1
        row += 1

        ' The whole two-row header block A3:M4 is bolded, centred and framed before any text is
        ' written.
        rg = ws.Range("A3", "M4")
        rg.Font.Bold = True
        rg.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        SetBorders(rg)

        rg = ws.Range("E3", "K3")
        rg.Merge()
        rg.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rg.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


        ' Writes each main heading in row 3. Where the row-4 entry at the same index is empty
        ' (columns A to D, L and M), the two header cells are merged vertically, for example A3:A4
        ' for STT.
        For i As Integer = 0 To heads.Split(vbTab).Length - 1
            ws.Cells(row, col + i).Value2 = heads.Split(vbTab)(i)
            If heads2.Split(vbTab)(i) = "" Then
                ws.Range(ws.Cells(row, col + i), ws.Cells(row + 1, col + i)).Merge()
            End If
            ws.Cells(row, col + i).WrapText = True
        Next
        row = row + 1
        col = 1
        ' Only non-empty entries are written into row 4, so the merged columns keep just their
        ' row-3 heading.
        For i As Integer = 0 To heads2.Split(vbTab).Length - 1
            If heads2.Split(vbTab)(i) = "" Then
            Else
                ws.Cells(row, col + i).Value2 = heads2.Split(vbTab)(i)
            End If
        Next
        ' row is now 5, the first data row. The sections below also assume row 5 as their start.
        row = row + 1

        ' emo comes from the stored UsingFloorConcrete setting, which defaults to Yes. It decides
        ' whether slab concrete is taken over the whole outline minus openings or piece by piece
        ' over Floors. It also decides whether beam concrete depth has the slab thickness taken
        ' off.
        Dim emo As Boolean = IsTrue(GetSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", "Yes"))
        Princ("UsingFullFloorConcrete=" & emo, "")

        ' Excel's own separators are saved, then forced to '.' for decimals and ',' for thousands
        ' with system separators off. Numeric text spliced into the formulas below is therefore
        ' read with a point as the decimal mark. The saved values are put back at the end.
        Dim saveNumFmt As Boolean = app.UseSystemSeparators
        Dim saveDecSep As String = app.DecimalSeparator
        Dim saveThouSep As String = app.ThousandsSeparator
        app.DecimalSeparator = "."
        app.ThousandsSeparator = ","
        app.UseSystemSeparators = False
        ' Both formats round to at most three decimals and drop trailing zeros, so 1234.5678 gives
        ' 1234.568 and 2.0 gives 2. The decimal mark comes from the current .NET culture.
        Dim emn As String = "0.###"
        Dim emm As String = "0.###"

        ' rLasGroupe holds the first row of the section being written. The row just above it is
        ' that section's numbered row, where the column-11 total goes.
        Dim rLasGroupe As Integer = row

        ' Every section below sits inside this check, so an empty list writes no data rows and no
        ' grand total.
        If WPFs.Any Then
            row = 5
            ' Section 1 numbered row: item number, code, description and unit, with the unit
            ' centred in column 4.
            ws.Cells(row, 1).Value2 = "1"
            ws.Cells(row, 2).Value2 = "AF.81151"
            ws.Cells(row, 3).Value2 = "Ván khuôn gỗ. Ván khuôn sàn mái"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            ' Set once per section, not once per panel, so every panel's total formula below is
            ' anchored to the same numbered row.
            rLasGroupe = row
            For Each w In WPFs
                ' Column 3 shows the text of column 5 followed by a colon. r[0]c[2] means the same
                ' row, two columns to the right. Every formula in this module addresses cells by
                ' such offsets from its own cell.
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                row = row + 1
                ' Edge row. Column 3 shows the column-10 result, and column 5 builds its label
                ' from the panel name above plus '.0'. Without a rectangle, column 10 is outline
                ' length (Curve length in mm × 0.001) × thickness. A missing outline gives length
                ' 0.
                ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                ws.Cells(row, 3).WrapText = True
                ws.Cells(row, 5).Value2 = "=r[-1]c[0]&"".0"""
                ws.Cells(row, 6).Value2 = 1
                ws.Cells(row, 7).Value2 = (0.001 * If(w.FLS.Curve IsNot Nothing, Curves.Length(w.FLS.Curve), 0)).ToString(emm)
                ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                ' A rectangular outline switches to 2 × (Dai + Rong) × thickness. Dai 6, Rong 4
                ' and thickness 0.1 give 2 × 10 × 0.1 = 2.
                If w.FLS.Rectangle IsNot Nothing AndAlso w.FLS.Rectangle.HasValue Then
                    ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 6).Value2 = 2
                    ws.Cells(row, 7).Value2 = w.FLS.Rectangle.Dai
                    ws.Cells(row, 8).Value2 = w.FLS.Rectangle.Rong
                    ws.Cells(row, 10).Value2 = "=r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"
                End If
                ws.Cells(row, 9).Value2 = w.FLS.Thickm
                ws.Cells(row, 9).Font.Italic = True
                ' The thickness cell's absolute A1 address, such as $I$7, is stored on FLS. Later
                ' rows and sections refer to that one cell, so editing it in the sheet updates
                ' every quantity built on it.
                w.FLS.ThickAddress = ws.Cells(row, 9).AddressLocal(True, True, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1, objOpt, objOpt)
                ' One row per opening: its perimeter × thickness, like the edge row. The label
                ' LT.n uses the opening's 1-based position in LTS. If the same object appears
                ' twice, IndexOf returns its first position, so both rows get the same label.
                For Each rlt In w.FLS.LTS
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = "LT." & (1 + w.FLS.LTS.IndexOf(rlt)).ToString
                    ws.Cells(row, 6).Value2 = 1
                    ws.Cells(row, 7).Value2 = (0.001 * Curves.Length(rlt.Curve)).ToString(emm)
                    ' The literal thickness is a fallback for when no address is recorded.
                    ' ThickAddress was set a few lines above for this panel, so the cell reference
                    ' is what gets written here.
                    ws.Cells(row, 9).Value2 = If(w.FLS.ThickAddress <> "", "=" & w.FLS.ThickAddress, w.FLS.Thickm.ToString)
                    ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                    If rlt.HasValue Then
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 6).Value2 = 2
                        ws.Cells(row, 7).Value2 = rlt.Dai.ToString(emm)
                        ws.Cells(row, 8).Value2 = rlt.Rong.ToString(emm)
                        ' Same product as the edge row, thickness × 2 × (Dai + Rong), with the
                        ' factors in a different order.
                        ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])"
                    End If
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                Next
                ' Each floor piece gives count × area. The area comes from its Curve in mm² ×
                ' 0.000001 and is spliced into the formula as a number, so area 12,000,000 with
                ' count 2 gives 24. A rectangular piece instead uses count × Dai × Rong from
                ' columns 6 to 8.
                For Each fr In w.FLS.Floors
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = fr.Name
                    ws.Cells(row, 6).Value2 = fr.Count
                    ws.Cells(row, 10).Value2 = "=r[0]c[-4]*" & (0.000001 * fr.Curve.Area).ToString(emm)
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    If fr.Rectangle IsNot Nothing AndAlso fr.Rectangle.HasValue Then
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 7).Value2 = fr.Rectangle.Dai.ToString(emm)
                        ws.Cells(row, 8).Value2 = fr.Rectangle.Rong.ToString(emm)
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    End If
                Next
                ' Written into column 11 of the numbered row after each panel and overwritten by
                ' the next, so the last write covers the whole section. With rLasGroupe 6 and row
                ' 12 after the last panel, row 5 gets sum(r[2]c[-1]:r[7]c[-1]), which is column 10
                ' of rows 7 to 12.
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                ' Moves past the panel's last row, so the next panel's name row or the next
                ' numbered row starts fresh.
                row = row + 1
            Next
            ' Frames the section from its numbered row down to the current row across all 13
            ' header columns.
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "2"
            ws.Cells(row, 2).Value2 = "AF.12412"
            ws.Cells(row, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông sàn mái, đá 1x2, mác 200, PCB30"
            ws.Cells(row, 4).Value2 = "m3"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            ' Section 2, slab concrete. Each panel gets a name row followed by either one
            ' whole-slab row (emo on) or one row per floor piece.
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                If emo Then
                    row = row + 1
                    ws.Cells(row, 6).Value2 = 1
                    ' References the thickness cell recorded in section 1. Section 1 must
                    ' therefore have run for the same panel before this one.
                    ws.Cells(row, 9).Value2 = "=" & w.FLS.ThickAddress
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    If w.FLS.LTS.Any Then
                        ' Each opening contributes Dai*Rong when it is rectangular, otherwise its
                        ' curve area converted from mm² to m², joined with '+'. With more than one
                        ' opening the sum is bracketed so the whole sum is subtracted. A 6×4
                        ' rectangle with openings 1×1 and 0.5×2 gives 6*4-(1*1+0.5*2) = 22, and ×
                        ' thickness 0.1 × count 1 gives 2.2.
                        Dim SthSbLtSnChne As String = String.Join("+", w.FLS.LTS.Select(Function(x) If(x.HasValue, x.Dai.ToString(emm) & "*" & x.Rong.ToString(emm), (x.Curve.Area * 0.001 * 0.001).ToString(emn))))
                        If w.FLS.LTS.Count > 1 Then SthSbLtSnChne = "(" & SthSbLtSnChne & ")"
                        If w.FLS.Rectangle IsNot Nothing AndAlso w.FLS.Rectangle.HasValue Then
                            ' The label repeats the same expression as text: count, the bracketed
                            ' net area, then thickness and the column-10 result.
                            ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*(""&" & w.FLS.Rectangle.Dai.ToString(emm) & "&""*""&" & w.FLS.Rectangle.Rong.ToString(emm) & "&""-" & SthSbLtSnChne & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(row, 10).Value2 = "=r[0]c[-4]*(" & w.FLS.Rectangle.Dai.ToString(emm) & "*" & w.FLS.Rectangle.Rong.ToString(emm) & "-" & SthSbLtSnChne & ")*r[0]c[-1]"
                        ElseIf w.FLS.Curve IsNot Nothing Then
                            ws.Cells(row, 3).Value2 = "=""(" & (w.FLS.Curve.Area * 0.001 * 0.001).ToString(emn) & "-" & SthSbLtSnChne & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(row, 10).Value2 = "=(" & (w.FLS.Curve.Area * 0.001 * 0.001).ToString(emn) & "-" & SthSbLtSnChne & ")*r[0]c[-1]"
                        End If
                    Else
                        ' With no openings, a rectangle uses the cells for count × Dai × Rong ×
                        ' thickness, and a curve outline uses area × thickness.
                        If w.FLS.Rectangle IsNot Nothing AndAlso w.FLS.Rectangle.HasValue Then
                            ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(row, 7).Value2 = w.FLS.Rectangle.Dai.ToString(emm)
                            ws.Cells(row, 8).Value2 = w.FLS.Rectangle.Rong.ToString(emm)
                            ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        ElseIf w.FLS.Curve IsNot Nothing Then
                            ws.Cells(row, 3).Value2 = "=" & (w.FLS.Curve.Area * 0.001 * 0.001).ToString(emn) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(row, 10).Value2 = "=" & (w.FLS.Curve.Area * 0.001 * 0.001).ToString(emn) & "*r[0]c[-1]"
                        End If
                    End If
                Else
                    ' With emo off, each floor piece gives count × thickness × area. Its area is
                    ' in m², spliced into the formula as a number.
                    For Each fr In w.FLS.Floors
                        row = row + 1
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&" & (fr.Curve.Area * 0.001 * 0.001).ToString(emm) & "&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 5).Value2 = fr.Name
                        ws.Cells(row, 6).Value2 = fr.Count
                        ' Each floor piece reuses section 1's thickness cell, falling back to the
                        ' literal thickness only if no address was recorded.
                        ws.Cells(row, 9).Value2 = If(w.FLS.ThickAddress <> "", "=" & w.FLS.ThickAddress, w.FLS.Thickm.ToString)
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-1]*" & (fr.Curve.Area * 0.001 * 0.001).ToString(emm)
                        ws.Cells(row, 10).NumberFormat = "0.00#"
                        If fr.Rectangle IsNot Nothing AndAlso fr.Rectangle.HasValue Then
                            ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ws.Cells(row, 7).Value2 = fr.Rectangle.Dai.ToString(emm)
                            ws.Cells(row, 8).Value2 = fr.Rectangle.Rong.ToString(emm)
                            ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        End If
                    Next
                End If
                ' Same column-11 total pattern as section 1, rewritten after each panel.
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "3"
            ws.Cells(row, 2).Value2 = "AF.61711"
            ws.Cells(row, 3).Value2 = "Công tác gia công lắp dựng cốt thép. Cốt thép sàn mái, đường kính cốt thép <=10mm"
            ws.Cells(row, 4).Value2 = "kg"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ' Steel blocks come from ExportCaukienTheps. It advances row by reference and
                ' rewrites the section total itself.
                ExportCaukienTheps(w.ThepSan, ws, row, rLasGroupe, w)
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "4"
            ws.Cells(row, 2).Value2 = "AF.81141"
            ws.Cells(row, 3).Value2 = "Ván khuôn gỗ. Ván khuôn xà dầm, giằng"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                ' Beams are listed in name order, each with a name row. Beams with no Items
                ' produce only that name row.
                For Each bm As BeamInfor In w.FLS.Beams.OrderBy(Function(x) x.Name)
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(row, 5).Value2 = bm.Name
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    ' A single-piece beam gets two rows: the two side faces, then the bottom face.
                    If bm.Items.Count = 1 Then
                        row = row + 1
                        ' Side faces. Column 6 holds Count × 2, column 7 the CurveVK length in
                        ' metres, and column 8 the depth H in metres less the slab thickness cell.
                        ' Count 2, length 5, H 400 and thickness 0.1 give 4 × 5 × 0.3 = 6.
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*2*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = "=" & bm.Count & "*2"
                        ws.Cells(row, 7).Value2 = "=" & String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm)))
                        ' The subtraction points at ThickAddress, so the formula follows any edit
                        ' to the thickness cell.
                        ws.Cells(row, 8).Value2 = "=" & bm.H * 0.001 & "-" & w.FLS.ThickAddress
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                        row = row + 1
                        ' Bottom face: Count × length × B in metres. Count 2, length 5 and B 200
                        ' give 2 × 5 × 0.2 = 2.
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm)))
                        ws.Cells(row, 8).Value2 = bm.B * 0.001
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    ElseIf bm.Items.Count > 1 Then
                        row = row + 1
                        ' x.H is in millimetres and Thickm in metres, hence × 0.001 before
                        ' subtracting: a 400 mm piece under a 0.1 slab gives 0.3. This uses the
                        ' number Thickm, not the cell reference.
                        Dim SthSuCSxaDm As String = String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm) & "*" & (x.H * 0.001 - w.FLS.Thickm).ToString(emm)))
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*2*(" & SthSuCSxaDm & ") = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = "=" & bm.Count & "*2"
                        ws.Cells(row, 7).Value2 = "=" & SthSuCSxaDm
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                        row = row + 1
                        ' Bottom faces of all pieces: length × B in metres, summed and multiplied
                        ' by Count in column 10.
                        Dim SthSuCSxaVch As String = String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm) & "*" & (x.B * 0.001).ToString))
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*(" & SthSuCSxaVch & ") = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & SthSuCSxaVch
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                    End If
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "5"
            ws.Cells(row, 2).Value2 = "AF.12312"
            ws.Cells(row, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông xà dầm, giằng nhà, chiều cao <= 6m, đá 1x2, mác 200, PCB30"
            ws.Cells(row, 4).Value2 = "m3"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            ' Section 5, beam concrete, with the same per-panel and per-beam layout as section 4.
            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                For Each bm As BeamInfor In w.FLS.Beams.OrderBy(Function(x) x.Name)
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(row, 5).Value2 = bm.Name
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    If bm.Items.Count = 1 Then
                        row = row + 1
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.Curve) * 0.001).ToString(emm)))
                        ws.Cells(row, 8).Value2 = bm.B * 0.001
                        ' With emo on, the slab thickness is taken off the beam depth in
                        ' millimetres before converting. H 400 with Thickm 0.1 gives (400 − 100) ×
                        ' 0.001 = 0.3, so count 2, length 5 and B 0.2 give 0.6. With emo off the
                        ' full 0.4 is used.
                        ws.Cells(row, 9).Value2 = If(emo, (bm.H - w.FLS.Thickm * 1000) * 0.001, bm.H * 0.001)
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        ws.Cells(row, 10).NumberFormat = "0.00#"
                    ElseIf bm.Items.Count > 1 Then
                        row = row + 1
                        ' For several pieces, each piece's length × B × depth, with the same emo
                        ' rule, is summed and multiplied by Count.
                        Dim SthSuCSxaDam As String = String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.Curve) * 0.001).ToString(emm) & "*" & x.B * 0.001 & "*" & If(emo, x.H - w.FLS.Thickm * 1000, x.H) * 0.001))
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*(" & SthSuCSxaDam & ") = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & SthSuCSxaDam
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                        ws.Cells(row, 10).NumberFormat = "0.00#"
                    End If
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "6"
            ws.Cells(row, 2).Value2 = "AF.615.."
            ws.Cells(row, 3).Value2 = "Công tác gia công lắp dựng cốt thép. Cốt thép xà dầm, giằng, đường kính cốt thép ..., chiều cao <= 6m"
            ws.Cells(row, 4).Value2 = "kg"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ' Section 6, beam steel, written the same way as section 3 from each panel's
                ' ThepDam.
                ExportCaukienTheps(w.ThepDam, ws, row, rLasGroupe, w)
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "7"
            ws.Cells(row, 2).Value2 = "AF.81132"
            ws.Cells(row, 3).Value2 = "Ván khuôn gỗ. Ván khuôn cột, cột vuông, chữ nhật"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                ' Columns are listed in name order, one row each.
                For Each cl As ColumnInfor In w.FLS.Columns.OrderBy(Function(x) x.Name)
                    Dim hCl As Double = cl.Height
                    ' When the panel's cCaoCot box is checked, the typed height replaces each
                    ' column's own Height. Values below 10 are read as metres and scaled to
                    ' millimetres, while larger values are taken as millimetres already, so 3.6
                    ' and 3600 both give 3600.
                    If w.cCaoCot.IsChecked Then hCl = If(ToDouble(w.tbChieuCaoCot.Text, 0) < 10, ToDouble(w.tbChieuCaoCot.Text, 0) * 1000, ToDouble(w.tbChieuCaoCot.Text, 0))
                    row = row + 1
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = cl.Name
                    ws.Cells(row, 6).Value2 = cl.Count
                    ' Round columns use perimeter B × 3.14 and leave column 8 blank. Rectangular
                    ' ones use 2 × (B + H). Count 4, B 0.3, H 0.2 and height 3.6 give 4 × 2 × 0.5
                    ' × 3.6 = 14.4.
                    ws.Cells(row, 3).Value2 = If(cl.Circle, "=r[0]c[3]&""*""&r[0]c[4]&""*""&3.14&""*""&r[0]c[6]&"" = ""&r[0]c[7]", "=r[0]c[3]&""*2*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]")
                    ws.Cells(row, 7).Value2 = cl.B * 0.001
                    ' CObj gives both branches one type, so the cell can receive either a blank
                    ' string or a number.
                    ws.Cells(row, 8).Value2 = If(cl.Circle, "", CObj(cl.H * 0.001))
                    ' Height in millimetres is converted and written as a short formula, for
                    ' example =3.6.
                    ws.Cells(row, 9).Value2 = "=" & hCl * 0.001
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    ws.Cells(row, 10).Value2 = If(cl.Circle, "=r[0]c[-4]*(r[0]c[-3]*3.14)*r[0]c[-1]", "=r[0]c[-4]*2*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]")
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "8"
            ws.Cells(row, 2).Value2 = "AF.12212"
            ws.Cells(row, 3).Value2 = "Đổ bê tông thủ công bằng máy trộn, bê tông cột, tiết diện cột <= 0,1m2, chiều cao <= 6m, đá 1x2, mác 200, PCB30"
            ws.Cells(row, 4).Value2 = "m3"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                For Each cl As ColumnInfor In w.FLS.Columns.OrderBy(Function(x) x.Name)
                    Dim hCl As Double = cl.Height
                    If w.cCaoCot.IsChecked Then hCl = If(ToDouble(w.tbChieuCaoCot.Text, 0) < 10, ToDouble(w.tbChieuCaoCot.Text, 0) * 1000, ToDouble(w.tbChieuCaoCot.Text, 0))
                    row = row + 1
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = cl.Name
                    ws.Cells(row, 6).Value2 = cl.Count
                    ' Column 10 briefly holds the cross-section area in m². The formula written
                    ' below replaces it.
                    ws.Cells(row, 10).Value2 = (cl.Curve.Area * 0.001 * 0.001).ToString(emn)
                    ws.Cells(row, 3).Value2 = If(cl.Circle, "=r[0]c[3]&""*""&r[0]c[4]/2&""^2*3.14*""&r[0]c[6]&"" = ""&r[0]c[7]", "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]")
                    ws.Cells(row, 7).Value2 = cl.B * 0.001
                    ws.Cells(row, 8).Value2 = If(cl.Circle, "", CObj(cl.H * 0.001))
                    ws.Cells(row, 9).Value2 = "=" & hCl * 0.001
                    ' Round columns give count × (B/2)² × 3.14 × height, and rectangular ones
                    ' count × B × H × height. Count 4, B 0.3, H 0.2 and height 3.6 give 0.864.
                    ' These are assigned through FormulaR1C1.
                    If cl.Circle Then
                        ws.Cells(row, 10).FormulaR1C1 = "=r[0]c[-4]*(r[0]c[-3]/2)^2*3.14*r[0]c[-1]"
                    Else
                        ws.Cells(row, 10).FormulaR1C1 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                    End If
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "9"
            ws.Cells(row, 2).Value2 = "AF.614.."
            ws.Cells(row, 3).Value2 = "Công tác gia công lắp dựng cốt thép cột, đường kính cốt thép..."
            ws.Cells(row, 4).Value2 = "kg"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            For Each w In WPFs
                ' Section 9, column steel, from each panel's ThepCot.
                ExportCaukienTheps(w.ThepCot, ws, row, rLasGroupe, w)
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "10"
            ws.Cells(row, 2).Value2 = "TRS"
            ws.Cells(row, 3).Value2 = "Khối lượng trát, bả, lăn sơn trần"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            rLasGroupe = row
            ' Section 10, ceiling plaster. It repeats section 1's layout: edge row, one row per
            ' opening, one row per floor piece.
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                row = row + 1
                ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                ws.Cells(row, 3).WrapText = True
                ws.Cells(row, 5).Value2 = "=r[-1]c[0]&"".0"""
                ws.Cells(row, 6).Value2 = 1
                ws.Cells(row, 7).Value2 = (0.001 * If(w.FLS.Curve IsNot Nothing, Curves.Length(w.FLS.Curve), 0)).ToString(emm)
                ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                If w.FLS.Rectangle IsNot Nothing AndAlso w.FLS.Rectangle.HasValue Then
                    ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 6).Value2 = 2
                    ws.Cells(row, 7).Value2 = w.FLS.Rectangle.Dai
                    ws.Cells(row, 8).Value2 = w.FLS.Rectangle.Rong
                    ws.Cells(row, 10).Value2 = "=r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]"
                End If
                ws.Cells(row, 9).Value2 = w.FLS.Thickm
                ws.Cells(row, 9).Font.Italic = True
                ' Overwrites ThickAddress with this section's thickness cell. Section 11's beam
                ' sides then reference this cell rather than the one from section 1.
                w.FLS.ThickAddress = ws.Cells(row, 9).AddressLocal(True, True, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1, objOpt, objOpt)
                For Each rlt In w.FLS.LTS
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = "LT." & (1 + w.FLS.LTS.IndexOf(rlt)).ToString
                    ws.Cells(row, 6).Value2 = 1
                    ws.Cells(row, 7).Value2 = (0.001 * Curves.Length(rlt.Curve)).ToString(emm)
                    ws.Cells(row, 9).Value2 = If(w.FLS.ThickAddress <> "", "=" & w.FLS.ThickAddress, w.FLS.Thickm.ToString)
                    ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-3]"
                    If rlt.HasValue Then
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 6).Value2 = 2
                        ws.Cells(row, 7).Value2 = rlt.Dai.ToString(emm)
                        ws.Cells(row, 8).Value2 = rlt.Rong.ToString(emm)
                        ws.Cells(row, 10).Value2 = "=r[0]c[-1]*r[0]c[-4]*(r[0]c[-3]+r[0]c[-2])"
                    End If
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                Next
                For Each fr In w.FLS.Floors
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[7]&"" = ""&r[0]c[7]"
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = fr.Name
                    ws.Cells(row, 6).Value2 = fr.Count
                    ws.Cells(row, 10).Value2 = "=r[0]c[-4]*" & (0.000001 * fr.Curve.Area).ToString(emm)
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    If fr.Rectangle IsNot Nothing AndAlso fr.Rectangle.HasValue Then
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 7).Value2 = fr.Rectangle.Dai.ToString(emm)
                        ws.Cells(row, 8).Value2 = fr.Rectangle.Rong.ToString(emm)
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    End If
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "11"
            ws.Cells(row, 2).Value2 = "TRD"
            ws.Cells(row, 3).Value2 = "Khối lượng trát, bả, lăn sơn dầm"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            ' Section 11, beam plaster, built like section 4: sides less slab thickness, plus
            ' bottom faces.
            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                For Each bm As BeamInfor In w.FLS.Beams.OrderBy(Function(x) x.Name)
                    row = row + 1
                    ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                    ws.Cells(row, 5).Value2 = bm.Name
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    If bm.Items.Count = 1 Then
                        row = row + 1
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*2*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = "=" & bm.Count & "*2"
                        ws.Cells(row, 7).Value2 = "=" & String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm)))
                        ' Points at the thickness cell recorded in section 10.
                        ws.Cells(row, 8).Value2 = "=" & bm.H * 0.001 & "-" & w.FLS.ThickAddress
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                        row = row + 1
                        ws.Cells(row, 3).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm)))
                        ws.Cells(row, 8).Value2 = bm.B * 0.001
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]"
                    ElseIf bm.Items.Count > 1 Then
                        row = row + 1
                        ' Multi-piece side area per face, built as in section 4 with the number
                        ' Thickm.
                        Dim SthSuCDxaDm As String = String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm) & "*" & (x.H * 0.001 - w.FLS.Thickm).ToString(emm)))
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*2*(" & SthSuCDxaDm & ") = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = "=" & bm.Count & "*2"
                        ws.Cells(row, 7).Value2 = "=" & SthSuCDxaDm
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                        row = row + 1
                        Dim SthSuCDxaVch As String = String.Join("+", bm.Items.Select(Function(x) (Curves.Length(x.CurveVK) * 0.001).ToString(emm) & "*" & (x.B * 0.001).ToString))
                        ws.Cells(row, 3).Value2 = "=" & bm.Count & "&""*(" & SthSuCDxaVch & ") = ""&r[0]c[7]"
                        ws.Cells(row, 3).WrapText = True
                        ws.Cells(row, 6).Value2 = bm.Count
                        ws.Cells(row, 7).Value2 = "=" & SthSuCDxaVch
                        ws.Cells(row, 10).Value2 = "=r[0]c[-4]*r[0]c[-3]"
                    End If
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ws.Cells(row, 1).Value2 = "12"
            ws.Cells(row, 2).Value2 = "TRC"
            ws.Cells(row, 3).Value2 = "Khối lượng trát, bả, lăn sơn cột"
            ws.Cells(row, 4).Value2 = "m2"
            ws.Cells(row, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ws.Cells(row, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            row = row + 1

            ' Section 12, column plaster, built like section 7 with the same height override.
            rLasGroupe = row
            For Each w In WPFs
                ws.Cells(row, 3).Value2 = "=r[0]c[2]&"":"""
                ws.Cells(row, 5).Value2 = w.FLS.Name
                For Each cl As ColumnInfor In w.FLS.Columns.OrderBy(Function(x) x.Name)
                    Dim hCl As Double = cl.Height
                    If w.cCaoCot.IsChecked Then hCl = If(ToDouble(w.tbChieuCaoCot.Text, 0) < 10, ToDouble(w.tbChieuCaoCot.Text, 0) * 1000, ToDouble(w.tbChieuCaoCot.Text, 0))
                    row = row + 1
                    ws.Cells(row, 3).WrapText = True
                    ws.Cells(row, 5).Value2 = cl.Name
                    ws.Cells(row, 6).Value2 = cl.Count
                    ' Replaced a few lines below by the perimeter formula; only the number format
                    ' set here remains.
                    ws.Cells(row, 10).Value2 = (cl.Curve.Area * 0.001 * 0.001).ToString(emn)
                    ws.Cells(row, 10).NumberFormat = "0.00#"
                    ws.Cells(row, 3).Value2 = If(cl.Circle, "=r[0]c[3]&""*""&r[0]c[4]&""*""&3.14&""*""&r[0]c[6]&"" = ""&r[0]c[7]", "=r[0]c[3]&""*2*(""&r[0]c[4]&""+""&r[0]c[5]&"")*""&r[0]c[6]&"" = ""&r[0]c[7]")
                    ws.Cells(row, 7).Value2 = cl.B * 0.001
                    ws.Cells(row, 8).Value2 = If(cl.Circle, "", CObj(cl.H * 0.001))
                    ws.Cells(row, 9).Value2 = "=" & hCl * 0.001
                    ws.Cells(row, 10).Value2 = If(cl.Circle, "=r[0]c[-4]*(r[0]c[-3]*3.14)*r[0]c[-1]", "=r[0]c[-4]*2*(r[0]c[-3]+r[0]c[-2])*r[0]c[-1]")
                Next
                ws.Cells(rLasGroupe - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + row - rLasGroupe).ToString & "]c[-1])"
                row = row + 1
            Next
            rg = ws.Range(ws.Cells(rLasGroupe - 1, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
            ' The grand total sits one row below the last block. Column 13 sums from row 5 down to
            ' two rows above itself, because r[5-row] always lands on row 5. With the total on row
            ' 90, the range is rows 5 to 88.
            rLasGroupe = row
            row = row + 1
            ws.Cells(row, 3).Value2 = "Cộng"
            ws.Cells(row, 3).Font.Bold = True
            ws.Cells(row, 13).Value2 = "=sum(r[-2]c[0]:r[" & (0 - row + 5).ToString & "]c[0])"
            ws.Cells(row, 13).Font.Bold = True
            ' Frames the total row together with the row above it.
            rg = ws.Range(ws.Cells(rLasGroupe, 1), ws.Cells(row, heads.Split(vbTab).Length))
            SetBorders(rg)
        End If

        ' Widths for columns A to M in character units. There are 13 values, one for each header
        ' column.
        Dim colWidths As New List(Of Double) From {6, 9, 47, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 12, 12.5}
        For c As Integer = 0 To colWidths.Count - 1
            ws.Columns(c + 1).ColumnWidth = colWidths(c)
        Next
        ' AutoFit runs first so that the fixed heights of the title row and the two header rows
        ' that follow are not undone.
        ws.Rows.AutoFit()
        ws.Rows(1).RowHeight = 50
        ws.Rows(3).RowHeight = 28
        ws.Rows(4).RowHeight = 28

        ' Restores the separator settings saved before any data was written.
        app.DecimalSeparator = saveDecSep
        app.ThousandsSeparator = saveThouSep
        app.UseSystemSeparators = saveNumFmt
        ' Excel is shown only after the sheet is finished.
        app.Visible = True
    End Sub

    ''' <summary>
    ''' Writes one panel's steel block at r0. It is a name row, then three rows with weights from
    ''' DocBangTongHopThep.D10, D18 and D18p in column 10, labelled d&lt;=10, 10&lt;=d&lt;=18 and
    ''' d&gt;=18. r0 is ByRef and ends one row past the block, so panels stack. rlast is the
    ''' section's first row, and the total on row rlast − 1 is rewritten here.
    ''' </summary>
    Sub ExportCaukienTheps(Caukien As CauKienInfor, ws As Microsoft.Office.Interop.Excel.Worksheet, ByRef r0 As Integer, rlast As Integer, wpf As KLSanWPF)
        ' A missing component becomes an empty one only inside this call. A missing Steels list,
        ' though, is set on the passed object itself, so the caller's component keeps the empty
        ' list. The three rows are written either way.
        If Caukien Is Nothing Then Caukien = New CauKienInfor
        If Caukien.Steels Is Nothing Then Caukien.Steels = New List(Of SteelInfor)
        ws.Cells(r0, 3).Value2 = "=r[0]c[2]&"":"""
        ws.Cells(r0, 5).Value2 = wpf.FLS.Name
        r0 = r0 + 1
        If True Then
            ws.Cells(r0, 3).Value2 = "=""Thép d<=10: ""&r[0]c[7]"
            ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D10(Caukien.Steels)
            r0 = r0 + 1
            ws.Cells(r0, 3).Value2 = "=""Thép 10<=d<=18: ""&r[0]c[7]"
            ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D18(Caukien.Steels)
            r0 = r0 + 1
            ws.Cells(r0, 3).Value2 = "=""Thép d>=18: ""&r[0]c[7]"
            ws.Cells(r0, 10).Value2 = DocBangTongHopThep.D18p(Caukien.Steels)
            ' With rlast 20 and r0 23, row 19 gets sum(r[2]c[-1]:r[4]c[-1]), which is column 10 of
            ' rows 21 to 23. A later panel extends the range to its own last row.
            ws.Cells(rlast - 1, 11).Value2 = "=sum(r[2]c[-1]:r[" & (1 + r0 - rlast).ToString & "]c[-1])"
            r0 = r0 + 1
        End If
    End Sub

    ''' <summary>
    ''' Draws continuous lines on every cell border in the range, then thickens the four outer edges
    ''' so each block reads as a framed box. Inner lines keep their default weight.
    ''' </summary>
    Sub SetBorders(rg As Microsoft.Office.Interop.Excel.Range)
        rg.Cells.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        With rg.Cells.Borders
            .Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
            .Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
            .Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
            .Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
        End With
    End Sub
End Module
End Namespace
