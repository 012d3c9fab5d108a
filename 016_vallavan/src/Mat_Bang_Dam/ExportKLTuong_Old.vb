' Builds a bill-of-quantities sheet in a new Excel instance from a list of axis segments, with two
' work items: brick masonry volume and interior plastering area. On each axis, every wall item
' gets a quantity row. Non-wall, non-window items lying on that wall get deduction rows with
' negative counts, and the columns on a wall share one combined row. Each result is an Excel
' formula over the count, length, thickness and height cells, and a text formula beside it spells
' out the calculation. The masonry pass stores the sheet addresses of item dimensions, and the
' plastering pass links to them, so the two passes must run in this order. Excel's separators are
' forced to "." and "," during the export and restored afterwards, also on failure.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports ETABSv1
Imports System.Windows.Forms
Imports CutSteel.Hien_thi_Excel_tien_ich_tornerel
Imports vallavan.Tornerel_Curve
Imports vallavan.Banve
Imports vallavan.Mat_Bang_Dam
Imports vallavan.tinhts
Imports System.Globalization

Namespace Mat_Bang_Dam
Module ExportKLTuong_Old
    ''' <summary>
    ''' Each wp is one axis: its Items hold the walls and the elements on them, and its Count
    ''' multiplies every row of that axis. Nothing is returned; the caller is left with a visible,
    ''' unsaved workbook.
    ''' </summary>
    Sub ExportOld(ByVal wpfs As List(Of ItemSegment))
        ' NumberFormat is applied to result cells, while ERO formats every value written into
        ' cells and formula texts with at most three decimals, always under InvariantCulture so
        ' the decimal mark is a period.
        Dim NumberFormat As String = "0.00#"
        Dim ERO = "0.###"
        Dim Row As Integer = 1
        Dim Col As Integer = 1
        ' Passed wherever a COM call needs an omitted optional argument.
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim hopExcel As New Excel.Application
        ' tao moi 1 workbook tren Excel
        Dim hopThu As Excel.Workbook = hopExcel.Workbooks.Add(misValue)
        'Khai norlazo font chữ
        hopExcel.StandardFont = "Times New Roman"
        hopExcel.StandardFontSize = 11
        'Kiểm tra trạng thái đặt Các dấu phẩy phântách hàng đơn vị và dấu chấm phẩy phân tách thập phân (.,)
        Dim oldValueUseSystemSeparators As Boolean = hopExcel.UseSystemSeparators
        ' Saved so that both the success path and the Catch can put the user's settings back; the
        ' plastering pass also reuses the old decimal separator for display text.
        Dim oldValueDecimalSeparator As String = hopExcel.DecimalSeparator
        Dim oldValueThousandsSeparator As String = hopExcel.ThousandsSeparator
        Try
        'Đặt các trạng thái để excel hiểu được (.,)
        hopExcel.DecimalSeparator = "."
        hopExcel.ThousandsSeparator = ","
        hopExcel.UseSystemSeparators = False
        'Get first WorkSheet
        Dim SHEET As Excel.Worksheet = CType(hopThu.Worksheets(1), Excel.Worksheet)
        ' đặt tên cho sheet
        SHEET.Name = "Khoi luong"
        'Tiêu Đề Trên Cùng
        Dim Msg = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
        SHEET.Cells(Row, Col).Value2 = Msg
        With SHEET.Range("A1", "M1")
            .Font.Bold = True
            .Font.Size = 16
            .Merge()
            .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        ' row la hang
        Row += 1
        ' Two steps leave row 2 empty, so the table header occupies rows 3 and 4.
        Row += 1
        ' thiet lap alignment cho cau phia tren
        With SHEET.Range("A3", "M4")
            .Font.Bold = True ' set font cho ve bold
            .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        ExportKLSanWPF.SetBorders(SHEET.Range("A3", "M4"))
        '--------
        'gop merge o ben tren thanh voi nhau
        With SHEET.Range("E3", "K3") ' gop cot
            ' E3:K3 is the "Khối lượng" heading spanning the seven sub-columns named in row 4.
            .Merge()
            .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        '-----
        ' tao header cho table excel
        Dim columns() As String = ("STT" & vbTab & "Mã hiệu" & vbTab & "Nội dung công việc" & vbTab _
        & "Đơn vị" & vbTab & "Khối lượng" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab _
        & "Đơn giá" & vbTab & "Thành tiền") _
        .Split(vbTab)
        ' Both arrays split into 13 entries, A to M, and pair up by index: an empty entry in Cells
        ' marks a column whose header spans rows 3 and 4. Entries 0-3 and 11-12 (STT to Đơn vị,
        ' Đơn giá, Thành tiền) are merged vertically, and entries 4-10 fill E to K in row 4.
        Dim Cells() As String = (vbTab & vbTab & vbTab & vbTab & "Cấu kiện" & vbTab & "Số lượng" & vbTab _
        & "Dài" & vbTab & "Rộng" & vbTab & "Cao" & vbTab & "Cộng" & vbTab _
        & "Tổng" & vbTab & vbTab) _
        .Split(vbTab)
        ' cách  là cột

        Dim i As Integer
        For i = 0 To columns.Length - 1
            SHEET.Cells(Row, Col + i).Value2 = columns(i)
            ' Cells is read with the index of columns, which only works while both arrays keep the
            ' same length.
            If Cells(i) = "" Then
                'merge ô dọc
                SHEET.Range(SHEET.Cells(Row, Col + i), SHEET.Cells(Row + 1, Col + i)).Merge()
            End If
            SHEET.Cells(Row, Col + i).WrapText = True
        Next
        Row += 1
        ' Chiều dài, rộng, chiều cao
        Col = 1
        For i = 0 To Cells.Length - 1
            If Not (Cells(i) = "") Then
                SHEET.Cells(Row, Col + i).Value2 = Cells(i)
            End If
        Next
        Row += 1
        EDs.Princ("Export: NumberFormat=" & NumberFormat, "")
        Col = 0
        ' so thu tu
        SHEET.Cells(Row, 1 + Col).Value2 = "1"
        ' ma hieu
        SHEET.Cells(Row, 2 + Col).Value2 = "AE.22213"
        ' thong so
        SHEET.Cells(Row, 3 + Col).Value2 = "Xây gạch đất sét nung 6,5x10,5x22, xây tường thẳng, chiều dày <= 33cm, chiều cao <= 6m, vữa XM PCB30, cát mịn 1,5-2, mác 75"
        ' dvt
        SHEET.Cells(Row, 4 + Col).Value2 = "m3"
        SHEET.Cells(Row, 4 + Col).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        SHEET.Cells(Row, 4 + Col).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        With SHEET.Range(SHEET.Cells(Row, 1 + Col),
                      SHEET.Cells(Row, columns.Length + Col))
            .Font.Bold = True
        End With
        'tat ca 
        Dim Row_Start = Row
        ' Per axis: for each wall a heading row, a wall row, then deduction rows; one blank row
        ' follows each axis.
        For iWp As Integer = 0 To wpfs.Count - 1
            Dim wp As ItemSegment = wpfs(iWp)
            Dim isFirst As Boolean = True
            Dim Row_Start_Wall_Or_Column As Integer = Row
            For Each w In From x In wp.Items Where x.ItemSegmentType = ItemSegmentType.Wall
                Row += 1
                ' The first heading is a formula copying E of the same row ("Trục name") with a
                ' colon appended; later walls on the same axis get literal "(tiếp)" text.
                SHEET.Cells(Row, 3 + Col).Value2 = If(isFirst, "=r[0]c[2]&"":""", $"Trục {wp.Name} (tiếp):")
                SHEET.Cells(Row, 3 + Col).Font.Italic = True
                SHEET.Cells(Row, 5 + Col).Value2 = $"Trục {wp.Name}"
                Row += 1
                ' Text that reads like "2*3.5*0.22 = 1.54": count, drawn area, thickness, result.
                ' The area is scaled by 0.001*0.001, so 3,500,000 becomes 3.5; a missing rectangle
                ' gives 0.
                SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&{(If(w.Rectangle Is Nothing, 0, w.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                SHEET.Cells(Row, 3 + Col).WrapText = True
                SHEET.Cells(Row, 5 + Col).Value2 = "Tường"
                SHEET.Cells(Row, 6 + Col).Value2 = wp.Count ' Sl
                SHEET.Cells(Row, 8 + Col).Value2 = w.T.ToString(ERO, CultureInfo.InvariantCulture)
                ' Without a rectangle, volume is count * thickness * drawn area, with the area fixed
                ' as a number. When a rectangle exists, the next block replaces this with F*G*H*I:
                ' length, wall thickness and height.
                SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-2]*{(If(w.Rectangle Is Nothing, 0, w.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}"
                SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                If w.Rectangle IsNot Nothing AndAlso w.Rectangle.HasValue Then
                    SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    ' The rectangle's Rong goes into the Cao column.
                    SHEET.Cells(Row, 7 + Col).Value2 = w.Rectangle.Dai.ToString(ERO, CultureInfo.InvariantCulture)
                    SHEET.Cells(Row, 9 + Col).Value2 = w.Rectangle.Rong.ToString(ERO, CultureInfo.InvariantCulture)
                    SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                End If
                isFirst = False
                ' Deduction candidates are the axis items other than walls and windows whose
                ' midpoint InsideP accepts against this wall's P01-P02 with tolerance 1, so
                ' windows get no row in either pass.
                Dim columns_Inside As List(Of ItemSegment) = wp.Items.Where(Function(x) x.ItemSegmentType <> ItemSegmentType.Wall AndAlso x.ItemSegmentType <> ItemSegmentType.Window AndAlso InsertSteelBlocks.InsideP(x.P01.MidPointTo(x.P02, 0.5), w.P01, w.P02, 1)).ToList
                ' Grouping by type gives one combined row for columns and one row per item for
                ' every other type.
                For Each GroupT In columns_Inside.GroupBy(Function(x) x.ItemSegmentType)
                    Dim ListGroup As List(Of ItemSegment) = GroupT.ToList
                    If GroupT.Key = ItemSegmentType.Column Then
                        'Tru cot
                        Row += 1
                        Dim Formatstring As String = "+"
                        ' Column lengths joined with "+": lengths 0.3 and 0.4 give "0.3+0.4", used
                        ' both as the G formula (0.7) and inside the text.
                        Dim colmnFomular As String = String.Join(Formatstring, From x In ListGroup Select x.Rectangle.Dai.ToString(ERO, CultureInfo.InvariantCulture))
                        SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*({colmnFomular})*""&r[0]c[5]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                        SHEET.Cells(Row, 3 + Col).WrapText = True
                        SHEET.Cells(Row, 5 + Col).Value2 = WhatType(GroupT.Key)
                        ' The negative count makes the row subtract. With count 2, lengths 0.7, T
                        ' 0.22 and wall height 3, J = -2*0.7*0.22*3 = -0.924. The height comes
                        ' from the wall's H, not from the column.
                        SHEET.Cells(Row, 6 + Col).Value2 = -wp.Count
                        SHEET.Cells(Row, 7 + Col).Value2 = "=" & colmnFomular
                        SHEET.Cells(Row, 8 + Col).Value2 = w.T.ToString(ERO, CultureInfo.InvariantCulture)
                        SHEET.Cells(Row, 9 + Col).Value2 = w.H.ToString(ERO, CultureInfo.InvariantCulture)

                        SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                        SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                    Else
                        For Each itemS In GroupT
                            Row += 1
                            SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&{(If(itemS.Rectangle Is Nothing, 0, itemS.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                            SHEET.Cells(Row, 3 + Col).WrapText = True
                            ' The label gets the item's 1-based position in its group only when
                            ' the group has more than one item, e.g. "Cửa 2".
                            SHEET.Cells(Row, 5 + Col).Value2 = $"{WhatType(itemS.ItemSegmentType)}{If(ListGroup.Count = 1, "", $" {1 + ListGroup.IndexOf(itemS)}")}"
                            SHEET.Cells(Row, 6 + Col).Value2 = -wp.Count
                            SHEET.Cells(Row, 8 + Col).Value2 = w.T.ToString(ERO, CultureInfo.InvariantCulture)
                            ' Sl
                            SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-2]*{(If(itemS.Rectangle Is Nothing, 0, itemS.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}"
                            SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                            If itemS.Rectangle IsNot Nothing AndAlso itemS.Rectangle.HasValue Then
                                ' The text lists F, G, I, H, while J multiplies the same four
                                ' cells.
                                SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&""*""&r[0]c[5]&"" = ""&r[0]c[7]"
                                SHEET.Cells(Row, 7 + Col).Value2 = itemS.Rectangle.Dai.ToString(ERO, CultureInfo.InvariantCulture)
                                SHEET.Cells(Row, 9 + Col).Value2 = itemS.Rectangle.Rong.ToString(ERO, CultureInfo.InvariantCulture)
                                ' Absolute addresses such as $G$12 are stored on the item so the
                                ' plastering pass can link to these cells. They are set only when
                                ' the rectangle has a value, the same condition the plastering
                                ' pass checks before reading them.
                                itemS.DaiAddress = SHEET.Cells(Row, 7 + Col).AddressLocal(True, True, Excel.XlReferenceStyle.xlA1, misValue, misValue)
                                itemS.RongAddress = SHEET.Cells(Row, 9 + Col).AddressLocal(True, True, Excel.XlReferenceStyle.xlA1, misValue, misValue)
                                If itemS.ItemSegmentType = ItemSegmentType.Door Then
                                    ' In this pass a door's height cell is red; the plastering
                                    ' pass marks its linked copy blue.
                                    SHEET.Cells(Row, 9 + Col).Font.Color = XlRgbColor.rgbRed
                                End If
                                SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-2]*r[0]c[-1]"
                            End If
                        Next
                    End If
                Next
            Next
            ' Blank row closing the axis block.
            Row += 1
        Next
        ' Sums J from two rows below Row_Start to the row before Row, skipping the first axis
        ' heading, which has no J value. E.g. Row_Start 5 and Row 20 give r[2]:r[14], that is
        ' J7:J19.
        SHEET.Cells(Row_Start, 11 + Col).Value2 = $"=sum(r[2]c[-1]:r[{Row - Row_Start - 1}]c[-1])"
        ' The border runs through the trailing blank row.
        ExportKLSanWPF.SetBorders(SHEET.Range(SHEET.Cells(Row_Start, 1 + Col),
                      SHEET.Cells(Row, columns.Length + Col)))
        Row += 1

        ' Trat tuong
        SHEET.Cells(Row, 1 + Col).Value2 = "2"
        SHEET.Cells(Row, 2 + Col).Value2 = "AK.21223"
        SHEET.Cells(Row, 3 + Col).Value2 = "Trát tường trong, chiều dày trát 1,5cm, vữa XM PCB30 mác 75"
        SHEET.Cells(Row, 4 + Col).Value2 = "m2"
        SHEET.Cells(Row, 4 + Col).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        SHEET.Cells(Row, 4 + Col).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        With SHEET.Range(SHEET.Cells(Row, 1 + Col),
                      SHEET.Cells(Row, columns.Length + Col))
            .Font.Bold = True
        End With
        Row_Start = Row
        For iWp As Integer = 0 To wpfs.Count - 1
            Dim wp As ItemSegment = wpfs(iWp)
            Dim isFirst As Boolean = True
            Dim Row_Start_Wall_Or_Column As Integer = Row
            For Each w In From x In wp.Items Where x.ItemSegmentType = ItemSegmentType.Wall
                Row += 1
                SHEET.Cells(Row, 3 + Col).Value2 = If(isFirst, "=r[0]c[2]&"":""", $"Trục {wp.Name} (tiếp):")
                SHEET.Cells(Row, 3 + Col).Font.Italic = True
                SHEET.Cells(Row, 5 + Col).Value2 = $"Trục {wp.Name}"
                Row += 1
                SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&{(If(w.Rectangle Is Nothing, 0, w.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                SHEET.Cells(Row, 3 + Col).WrapText = True
                SHEET.Cells(Row, 5 + Col).Value2 = "Tường"
                ' Twice the axis count: both faces of the wall are plastered.
                SHEET.Cells(Row, 6 + Col).Value2 = 2 * wp.Count ' Sl
                SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-1]*{(If(w.Rectangle Is Nothing, 0, w.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}"
                SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                If w.Rectangle IsNot Nothing AndAlso w.Rectangle.HasValue Then
                    SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                    SHEET.Cells(Row, 7 + Col).Value2 = w.Rectangle.Dai.ToString(ERO, CultureInfo.InvariantCulture)
                    SHEET.Cells(Row, 9 + Col).Value2 = w.Rectangle.Rong.ToString(ERO, CultureInfo.InvariantCulture)
                    ' With a rectangle, J = count * Dai * Rong; e.g. count 2, 3.5 by 3 gives 21.
                    SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                End If
                isFirst = False
                Dim columns_Inside As List(Of ItemSegment) = wp.Items.Where(Function(x) x.ItemSegmentType <> ItemSegmentType.Wall AndAlso x.ItemSegmentType <> ItemSegmentType.Window AndAlso InsertSteelBlocks.InsideP(x.P01.MidPointTo(x.P02, 0.5), w.P01, w.P02, 1)).ToList
                For Each GroupT In columns_Inside.GroupBy(Function(x) x.ItemSegmentType)
                    ' Columns get no plastering row; their branch is empty.
                    If GroupT.Key = ItemSegmentType.Column Then
                    Else
                        Dim ListGroup As List(Of ItemSegment) = GroupT.ToList
                        Dim ListAddress As New List(Of String)
                        Dim ListValue As New List(Of String)
                        For Each itemS In GroupT
                            Row += 1
                            SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&{(If(itemS.Rectangle Is Nothing, 0, itemS.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            SHEET.Cells(Row, 3 + Col).WrapText = True
                            SHEET.Cells(Row, 5 + Col).Value2 = $"{WhatType(itemS.ItemSegmentType)}{If(ListGroup.Count = 1, "", $" {1 + ListGroup.IndexOf(itemS)}")}"
                            ' Each opening is deducted from both faces.
                            SHEET.Cells(Row, 6 + Col).Value2 = -2 * wp.Count
                            SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-1]*{(If(itemS.Rectangle Is Nothing, 0, itemS.Rectangle.Curve.Area) * 0.001 * 0.001).ToString(ERO, CultureInfo.InvariantCulture)}"
                            If itemS.Rectangle IsNot Nothing AndAlso itemS.Rectangle.HasValue Then
                                SHEET.Cells(Row, 3 + Col).Value2 = $"=r[0]c[3]&""*""&r[0]c[4]&""*""&r[0]c[6]&"" = ""&r[0]c[7]"
                                ' Links to the dimension cells written in the masonry pass, so
                                ' editing a size there updates both items.
                                SHEET.Cells(Row, 7 + Col).Value2 = "=" & itemS.DaiAddress
                                SHEET.Cells(Row, 9 + Col).Value2 = "=" & itemS.RongAddress
                                ListAddress.AddRange({itemS.DaiAddress, itemS.RongAddress})
                                ' The same sizes kept as display text, with the period replaced by
                                ' the decimal separator Excel had before the export, because that
                                ' separator is back in force once the export ends.
                                ListValue.AddRange({itemS.Rectangle.Dai.ToString(ERO, CultureInfo.InvariantCulture).Replace(".", oldValueDecimalSeparator), itemS.Rectangle.Rong.ToString(ERO, CultureInfo.InvariantCulture).Replace(".", oldValueDecimalSeparator)})
                                If itemS.ItemSegmentType = ItemSegmentType.Door Then
                                    SHEET.Cells(Row, 9 + Col).Font.Color = XlRgbColor.rgbBlue
                                End If
                                SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                            End If
                            SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                        Next
                        If GroupT.Key = ItemSegmentType.Door AndAlso ListAddress.Count > 0 Then
                            Row += 1
                            SHEET.Cells(Row, 3 + Col).Value2 = "=r[0]c[3]&""*(" & String.Join("+", ListValue) & ")*""&r[0]c[6]&"" = ""&r[0]c[7]"
                            SHEET.Cells(Row, 3 + Col).WrapText = True
                            SHEET.Cells(Row, 5 + Col).Value2 = "Cạnh cửa"
                            SHEET.Cells(Row, 6 + Col).Value2 = 2 * wp.Count
                            SHEET.Cells(Row, 7 + Col).Value2 = "=" & String.Join("+", ListAddress)
                            SHEET.Cells(Row, 9 + Col).Value2 = w.T.ToString(ERO, CultureInfo.InvariantCulture)
                            SHEET.Cells(Row, 10 + Col).Value2 = $"=r[0]c[-4]*r[0]c[-3]*r[0]c[-1]"
                            SHEET.Cells(Row, 10 + Col).NumberFormat = NumberFormat
                        End If
                    End If
                Next
            Next
            Row += 1
        Next
        ' Same sum rule as the masonry total, relative to this item's header row.
        SHEET.Cells(Row_Start, 11 + Col).Value2 = $"=sum(r[2]c[-1]:r[{Row - Row_Start - 1}]c[-1])"
        ExportKLSanWPF.SetBorders(SHEET.Range(SHEET.Cells(Row_Start, 1 + Col),
                      SHEET.Cells(Row, columns.Length + Col)))

        '---------------------
        Dim arrDouble As New List(Of Double) From {6, 9, 47, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 8.55, 12, 12.5}
        For i = 0 To arrDouble.Count - 1
            SHEET.Columns(i + 1).ColumnWidth = arrDouble(i)
        Next

        ' make first row scale alittle bit larger than rows under it
        SHEET.Rows(1).RowHeight = 50
        SHEET.Rows(3).RowHeight = 28
        SHEET.Rows(4).RowHeight = 28
        SHEET.Rows.AutoFit()
        Catch
            hopExcel.DecimalSeparator = oldValueDecimalSeparator
            hopExcel.ThousandsSeparator = oldValueThousandsSeparator
            hopExcel.UseSystemSeparators = oldValueUseSystemSeparators
            hopThu.Close(False)
            hopExcel.Quit()
            Throw
        End Try
        'Trả về giá trị đặt dấu phấu phần cách
        hopExcel.DecimalSeparator = oldValueDecimalSeparator
        hopExcel.ThousandsSeparator = oldValueThousandsSeparator
        hopExcel.UseSystemSeparators = oldValueUseSystemSeparators
        hopExcel.Visible = True
    End Sub
    ''' <summary>
    ''' Maps an element type to its Vietnamese label for column E; Window and any unlisted type
    ''' yield an empty string.
    ''' </summary>
    Private Function WhatType(ByVal ist As ItemSegmentType) As String
        Select Case ist
            Case ItemSegmentType.Beam : Return "Dầm"
            Case ItemSegmentType.Column : Return "Cột"
            Case ItemSegmentType.Door : Return "Cửa"
            Case ItemSegmentType.Wall : Return "Tường"
            Case ItemSegmentType.Window
        End Select
        Return ""
    End Function
End Module
End Namespace
