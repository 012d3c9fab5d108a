' Writes a quantity takeoff for the walls of a FloorSumary into a new Excel workbook through COM
' interop, as two sections on one sheet: masonry volume in m3, then plaster area in m2. In each
' section every wall is listed piece by piece. Openings and columns that lie on a piece follow it
' as rows with negative counts, so a single SUM per section nets them out. Quantities are written
' as live formulas with relative references to the Số lượng, Dài, Rộng and Cao cells of their own
' row. The plaster section links opening sizes to cells whose addresses the masonry section stored
' on the items, so the masonry section must be written first.
Imports System.Globalization
Imports System.Windows.Media.Media3D
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.My.Resources
Imports vallavan.Mat_Bang_Dam
Imports sxLib

Namespace Mat_Bang_Dam
Module XuatDuToanExts

    ''' <summary>
    ''' Each wall's Count multiplies every row written for it. On success Excel is left open and
    ''' visible; on failure it is closed unsaved and the exception is rethrown.
    ''' </summary>
    Public Sub Export(flsum As FloorSumary)
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim xls As New Microsoft.Office.Interop.Excel.Application
        Dim wb = xls.Workbooks.Add(misValue)
        xls.StandardFont = "Times New Roman"
        xls.StandardFontSize = 12
        ' Excel's separators are switched to "." and "," while formulas are written, because
        ' number literals are spliced into formula text. They are put back after the last
        ' formula is written, or when the export fails, so keep new formula writes above that
        ' restore.
        Dim old_UseSystem = xls.UseSystemSeparators
        Dim old_DecimalSeparator = xls.DecimalSeparator
        Dim old_ThousandsSeparator = xls.ThousandsSeparator
        xls.DecimalSeparator = "."
        xls.ThousandsSeparator = ","
        xls.UseSystemSeparators = False
        Try
        ' Row v and column u are a cursor shared by everything below. Every data row is placed by
        ' incrementing v, so the later sums and borders derive their ranges from where v ends.
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = wb.Worksheets(1)
        xlSheet.Name = "Khoi luong"
        Dim u = 1, v = 1
        Dim exportTitle = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
        ' Both header strings split into 13 cells, columns A to M. The empty strings after Khối
        ' lượng line up with the seven sub-headings of the second row.
        Dim exportHead1 = "STT	Mã hiệu	Nội dung công việc	Đơn vị	Khối lượng							Đơn giá	Thành tiền".Split({vbTab}, StringSplitOptions.None)
        Dim exportHead2 = "				Cấu kiện	Số lượng	Dài	Rộng	Cao	Cộng	Tổng		".Split({vbTab}, StringSplitOptions.None)
        xlSheet.Cells(v, u).Value2 = exportTitle
        Dim rng = xlSheet.Range("A1", "M1")
        rng.Font.Bold = True
        rng.Font.Size = 16
        rng.Merge()
        rng.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rng.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        v += 1
        v += 1
        rng = xlSheet.Range("A3", "M4")
        rng.Font.Bold = True
        rng.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rng.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ExportKLSanWPF.SetBorders(rng)
        ' E3:K3 is merged so Khối lượng spans the seven quantity sub-columns.
        rng = xlSheet.Range("E3", "K3")
        rng.Merge()
        rng.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        rng.Cells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        For i = 0 To exportHead1.Length - 1
            xlSheet.Cells(v, u + i).Value2 = exportHead1(i)
            ' A column with no second-row label (A to D, L and M) has its header cell merged down
            ' over rows 3 and 4.
            If exportHead2(i) = "" Then
                xlSheet.Range(xlSheet.Cells(v, u + i), xlSheet.Cells(v + 1, u + i)).Merge()
            End If
            xlSheet.Cells(v, u + i).WrapText = True
        Next
        v += 1
        u = 1
        For i = 0 To exportHead2.Length - 1
            If exportHead2(i) <> "" Then
                xlSheet.Cells(v, u + i).Value2 = exportHead2(i)
            End If
        Next
        v += 1
        ' oo rounds numbers spliced into cells and formulas to at most two decimals, so 3.456 is
        ' written as 3.46. o is the display format of the Cộng cells and always shows two
        ' decimals, so 3 shows as 3.00.
        Dim o = "0.00#"
        Dim oo = "0.##"
        Dim ooo = "0.##"
        Dim oNumberFormat = o
        EDs.Princ($"Export: NumberFormat={oNumberFormat}")
        ' From here u is 0, so data column numbers are absolute: 3 description, 5 Cấu kiện, 6 Số
        ' lượng, 7 Dài, 8 Rộng, 9 Cao, 10 Cộng, 11 Tổng.
        u = 0
        xlSheet.Cells(v, 1 + u).Value2 = "1"
        xlSheet.Cells(v, 2 + u).Value2 = "XAY"
        xlSheet.Cells(v, 3 + u).Value2 = "Xây tường"
        xlSheet.Cells(v, 4 + u).Value2 = "m3"
        xlSheet.Cells(v, 4 + u).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        xlSheet.Cells(v, 4 + u).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        rng = xlSheet.Range(xlSheet.Cells(v, 1 + u), xlSheet.Cells(v, exportHead1.Length + u))
        rng.Font.Bold = True
        ' nTong keeps the section's heading row; the section total goes into its column 11 after
        ' all walls are listed.
        Dim nTong = v
        For Each wall In flsum.Walls
            Dim first = True
            Dim notuong = v

            ' Each Wall-type item of the wall gets a caption row and a quantity row. Openings and
            ' columns are matched to it further down by position.
            For Each wallPiece In wall.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                v += 1
                ' On the first piece the caption references column 5 of the same row (r[0]c[2]
                ' counted from column 3), so it reads as the axis label plus a colon. Later pieces
                ' of the same wall are marked as continued.
                xlSheet.Cells(v, 3 + u).Value2 = If(first, "=r[0]c[2]&"":""", $"Trục {wall.Name} (tiếp):")
                xlSheet.Cells(v, 3 + u).Font.Italic = True
                xlSheet.Cells(v, 5 + u).Value2 = $"Trục {wall.Name}"

                v += 1
                ' This is the fallback when there are no measured sides. Curve area in mm² is
                ' turned into m² (3,000,000 becomes 3) and multiplied by count and the thickness in
                ' the Rộng column.
                xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*""&{(wallPiece.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                xlSheet.Cells(v, 3 + u).WrapText = True
                xlSheet.Cells(v, 5 + u).Value2 = "Tường"
                xlSheet.Cells(v, 6 + u).Value2 = wall.Count
                xlSheet.Cells(v, 8 + u).Value2 = wallPiece.T.ToString(oo, CultureInfo.InvariantCulture)
                xlSheet.Cells(v, 10 + u).Value2 = $"=r[0]c[-4]*r[0]c[-2]*{(wallPiece.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}"
                xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                ' With measured sides the fallback is replaced, and volume becomes Số lượng × Dài
                ' × Rộng × Cao, with the side stored as Rong placed in Cao. For Count 2, Dài 5,
                ' thickness 0.22 and Rong 3.3, Cộng gives 2 × 5 × 0.22 × 3.3 = 7.26.
                If wallPiece.Rectangle IsNot Nothing AndAlso wallPiece.Rectangle.HasValue Then
                    xlSheet.Cells(v, 3 + u).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    xlSheet.Cells(v, 7 + u).Value2 = wallPiece.Rectangle.Dai.ToString(oo, CultureInfo.InvariantCulture)
                    xlSheet.Cells(v, 9 + u).Value2 = wallPiece.Rectangle.Rong.ToString(oo, CultureInfo.InvariantCulture)
                    xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                End If


                first = False
                ' A non-wall item is assigned to this piece when InsertSteelBlocks.InsideP accepts
                ' the midpoint of its P01–P02 segment against the piece's endpoints, with 1 as the
                ' last argument. Matches are grouped by type so each kind is listed together.
                Dim items = wall.Items.Where(Function(x) x.ItemSegmentType <> ItemSegmentType.Wall AndAlso InsertSteelBlocks.InsideP(Point3dExtensions.MidPointTo(x.P01, x.P02, 0.5), wallPiece.P01, wallPiece.P02, 1)).ToList
                For Each grWItem In items.GroupBy(Function(x) x.ItemSegmentType).ToList()
                    Dim wcItems = grWItem.ToList()
                    ' All columns on a piece collapse into one row. Their lengths are joined with
                    ' + into a Dài formula, and height comes from the piece's H. With Count 2,
                    ' lengths 0.22 and 0.3, thickness 0.22 and H 3.3, Cộng is −2 × 0.52 × 0.22 ×
                    ' 3.3 = −0.75504.
                    If grWItem.Key = ItemSegmentType.Column Then
                        v += 1
                        Dim joinedString = String.Join("+", wcItems.Select(Function(x) x.Rectangle.Dai.ToString(oo, CultureInfo.InvariantCulture)))
                        xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*({joinedString})*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        xlSheet.Cells(v, 3 + u).WrapText = True
                        xlSheet.Cells(v, 5 + u).Value2 = ExportKLTuong.WhatType(grWItem.Key)
                        ' The negative count makes each deduction row subtract inside the plain
                        ' section SUM.
                        xlSheet.Cells(v, 6 + u).Value2 = -wall.Count
                        xlSheet.Cells(v, 7 + u).Value2 = $"={joinedString}"
                        xlSheet.Cells(v, 8 + u).Value2 = wallPiece.T.ToString(oo, CultureInfo.InvariantCulture)
                        xlSheet.Cells(v, 9 + u).Value2 = wallPiece.H.ToString(oo, CultureInfo.InvariantCulture)
                        xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                        Continue For
                    End If

                    For Each wcItem In wcItems
                        v += 1
                        xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*""&{(wcItem.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                        xlSheet.Cells(v, 3 + u).WrapText = True
                        ' A type with several items numbers them from 1 in list order; a lone item
                        ' keeps the bare type name.
                        xlSheet.Cells(v, 5 + u).Value2 = $"{ExportKLTuong.WhatType(wcItem.ItemSegmentType)}{If(wcItems.Count = 1, "", $" {wcItems.IndexOf(wcItem) + 1}")}"
                        xlSheet.Cells(v, 6 + u).Value2 = -wall.Count
                        xlSheet.Cells(v, 8 + u).Value2 = wallPiece.T.ToString(oo, CultureInfo.InvariantCulture)
                        xlSheet.Cells(v, 10 + u).Value2 = $"=r[0]c[-4]*r[0]c[-2]*{(wcItem.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}"
                        xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                        If wcItem.Rectangle IsNot Nothing AndAlso wcItem.Rectangle.HasValue Then
                            xlSheet.Cells(v, 3 + u).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                            xlSheet.Cells(v, 7 + u).Value2 = wcItem.Rectangle.Dai.ToString(oo, CultureInfo.InvariantCulture)
                            xlSheet.Cells(v, 9 + u).Value2 = wcItem.Rectangle.Rong.ToString(oo, CultureInfo.InvariantCulture)
                            ' The absolute addresses of the Dài and Cao cells are stored on the
                            ' item for the plaster section to reference. That section therefore
                            ' relies on this loop having already run over the same items.
                            wcItem.DaiAddress = xlSheet.Cells(v, 7 + u).AddressLocal(True, True, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1, misValue, misValue)
                            wcItem.RongAddress = xlSheet.Cells(v, 9 + u).AddressLocal(True, True, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1, misValue, misValue)
                            If wcItem.ItemSegmentType = ItemSegmentType.Door Then
                                xlSheet.Cells(v, 9 + u).Font.Color = Microsoft.Office.Interop.Excel.XlRgbColor.rgbRed
                            End If
                            xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        End If
                    Next
                Next
            Next
            ' The row left blank after each wall separates walls, and the last one is where v
            ' stops for the section.
            v += 1
        Next
        ' Sum
        xlSheet.Cells(nTong, 11 + u).Value2 = $"=sum(r[2]c[-1]:r[{(v - nTong - 1).ToString}]c[-1])"
        rng = xlSheet.Range(xlSheet.Cells(nTong, 1 + u), xlSheet.Cells(v, exportHead1.Length + u))
        ExportKLSanWPF.SetBorders(rng)

        'T
        v += 1
        xlSheet.Cells(v, 1 + u).Value2 = "2"
        xlSheet.Cells(v, 2 + u).Value2 = "TRA"
        xlSheet.Cells(v, 3 + u).Value2 = "Trát tường"
        xlSheet.Cells(v, 4 + u).Value2 = "m2"
        xlSheet.Cells(v, 4 + u).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        xlSheet.Cells(v, 4 + u).VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        rng = xlSheet.Range(xlSheet.Cells(v, 1 + u), xlSheet.Cells(v, exportHead1.Length + u))
        rng.Font.Bold = True
        nTong = v
        For Each wall In flsum.Walls
            Dim first = True
            Dim notuong = v

            For Each wallPiece In wall.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                v += 1
                xlSheet.Cells(v, 3 + u).Value2 = If(first, "=r[0]c[2]&"":""", $"Trục {wall.Name} (tiếp):")
                xlSheet.Cells(v, 3 + u).Font.Italic = True
                xlSheet.Cells(v, 5 + u).Value2 = $"Trục {wall.Name}"

                v += 1
                xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*""&{(wallPiece.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                xlSheet.Cells(v, 3 + u).WrapText = True
                xlSheet.Cells(v, 5 + u).Value2 = "Tường"
                ' Both faces are plastered, so the count is doubled. With measured sides Cộng is
                ' Số lượng × Dài × Cao, so Count 1, Dài 5 and Rong 3.3 give 2 × 5 × 3.3 = 33.
                xlSheet.Cells(v, 6 + u).Value2 = 2 * wall.Count
                xlSheet.Cells(v, 10 + u).Value2 = $"=r[0]c[-4]*r[0]c[-1]*{(wallPiece.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}"
                xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                If wallPiece.Rectangle IsNot Nothing AndAlso wallPiece.Rectangle.HasValue Then
                    xlSheet.Cells(v, 3 + u).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    xlSheet.Cells(v, 7 + u).Value2 = wallPiece.Rectangle.Dai.ToString(oo, CultureInfo.InvariantCulture)
                    xlSheet.Cells(v, 9 + u).Value2 = wallPiece.Rectangle.Rong.ToString(oo, CultureInfo.InvariantCulture)
                    xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                End If


                first = False
                Dim items = wall.Items.Where(Function(x) x.ItemSegmentType <> ItemSegmentType.Wall AndAlso InsertSteelBlocks.InsideP(Point3dExtensions.MidPointTo(x.P01, x.P02, 0.5), wallPiece.P01, wallPiece.P02, 1)).ToList
                For Each grWItem In items.GroupBy(Function(x) x.ItemSegmentType).ToList()
                    Dim wcItems = grWItem.ToList()
                    ' Columns produce no rows in the plaster section.
                    If grWItem.Key = ItemSegmentType.Column Then
                        Continue For
                    End If

                    ' For each opening type, listDaiAddress gathers both linked cell addresses of
                    ' every measured item, and listRongAddress gathers the matching values as
                    ' text. The door-edge row below uses both lists.
                    Dim listDaiAddress As New List(Of String)
                    Dim listRongAddress As New List(Of String)
                    For Each wcItem In wcItems
                        v += 1
                        xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*""&{(wcItem.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        xlSheet.Cells(v, 3 + u).WrapText = True
                        xlSheet.Cells(v, 5 + u).Value2 = $"{ExportKLTuong.WhatType(wcItem.ItemSegmentType)}{If(wcItems.Count = 1, "", $" {wcItems.IndexOf(wcItem) + 1}")}"
                        xlSheet.Cells(v, 6 + u).Value2 = -2 * wall.Count
                        xlSheet.Cells(v, 10 + u).Value2 = $"=r[0]c[-4]*r[0]c[-1]*{(wcItem.Rectangle.Curve.Area * 0.001 * 0.001).ToString(oo, CultureInfo.InvariantCulture)}"
                        If wcItem.Rectangle IsNot Nothing AndAlso wcItem.Rectangle.HasValue Then
                            xlSheet.Cells(v, 3 + u).Value2 = "=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            ' Dài and Cao are formulas pointing at the cells written in the
                            ' masonry section, so editing an opening size there updates both
                            ' sections.
                            xlSheet.Cells(v, 7 + u).Value2 = $"={wcItem.DaiAddress}"
                            xlSheet.Cells(v, 9 + u).Value2 = $"={wcItem.RongAddress}"
                            listDaiAddress.AddRange({wcItem.DaiAddress, wcItem.RongAddress})
                            listRongAddress.AddRange({wcItem.Rectangle.Dai.ToString(oo, CultureInfo.InvariantCulture), wcItem.Rectangle.Rong.ToString(oo, CultureInfo.InvariantCulture)})

                            If wcItem.ItemSegmentType = ItemSegmentType.Door Then
                                xlSheet.Cells(v, 9 + u).Font.Color = Microsoft.Office.Interop.Excel.XlRgbColor.rgbBlue
                            End If
                            xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                        End If
                        xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                    Next
                    ' A door group with at least one measured door gets a Cạnh cửa row for the
                    ' reveals on both faces. Dài sums each door's width and height through the
                    ' linked cells, and Cao holds the wall thickness. One 0.9 by 2.2 door in a 0.2
                    ' wall with Count 1 gives 2 × 3.1 × 0.2 = 1.24. The caption shows the exported
                    ' values, so it does not follow later edits of the linked cells.
                    If grWItem.Key = ItemSegmentType.Door AndAlso listDaiAddress.Count > 0 Then
                        v += 1
                        xlSheet.Cells(v, 3 + u).Value2 = $"=r[0]c[3]&""*({String.Join("+", listRongAddress)})*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        xlSheet.Cells(v, 3 + u).WrapText = True
                        xlSheet.Cells(v, 5 + u).Value2 = "Cạnh cửa"
                        xlSheet.Cells(v, 6 + u).Value2 = 2 * wall.Count
                        xlSheet.Cells(v, 7 + u).Value2 = $"={String.Join("+", listDaiAddress)}"
                        xlSheet.Cells(v, 9 + u).Value2 = wallPiece.T.ToString(oo, CultureInfo.InvariantCulture)
                        xlSheet.Cells(v, 10 + u).Value2 = "=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                        xlSheet.Cells(v, 10 + u).NumberFormat = oNumberFormat
                    End If
                Next
            Next
            v += 1
        Next
        ' Sum
        xlSheet.Cells(nTong, 11 + u).Value2 = $"=sum(r[2]c[-1]:r[{(v - nTong - 1).ToString}]c[-1])"
        rng = xlSheet.Range(xlSheet.Cells(nTong, 1 + u), xlSheet.Cells(v, exportHead1.Length + u))
        ExportKLSanWPF.SetBorders(rng)


        xls.DecimalSeparator = old_DecimalSeparator
        xls.ThousandsSeparator = old_ThousandsSeparator
        xls.UseSystemSeparators = old_UseSystem
        ' Thirteen widths, applied in order to columns A to M.
        Dim ThicknessList As New List(Of Double) From {
        6, 9, 47, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 12, 12.5
    }
        For i = 0 To ThicknessList.Count - 1
            xlSheet.Columns(i + 1).ColumnWidth = ThicknessList(i)
        Next
        xlSheet.Rows(1).RowHeight = 50
        xlSheet.Rows(3).RowHeight = 28
        xlSheet.Rows(4).RowHeight = 28
        ' Tự động giãn cách dòng
        xlSheet.Rows.AutoFit()
        ' On success the workbook is only shown to the user. Nothing then saves or closes it.
        xls.Visible = True
        Catch
            ' On failure the separators are restored first, then the workbook is closed without
            ' saving and Excel quits. Throw passes the original exception on to the caller.
            xls.DecimalSeparator = old_DecimalSeparator
            xls.ThousandsSeparator = old_ThousandsSeparator
            xls.UseSystemSeparators = old_UseSystem
            wb.Close(False)
            xls.Quit()
            Throw
        End Try
    End Sub
End Module
End Namespace
