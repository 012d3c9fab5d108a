' Builds the quantity summary table as an Excel workbook through late-bound COM automation. It
' returns the saved path, or an empty string with the error text in the ByRef argument. It first
' plans the layout: each non-empty group gets one group header row and then one row per entry,
' stacked from row 6. The group order is walls and doors from the arguments, then columns,
' lintels, bracing, beams, finishing and slabs from module-level lists. Input cells get values and
' quantity cells get formulas that reference them, so edits in Excel recompute. A total row then
' sums each quantity column over the planned row ranges.
Imports System.IO
Imports System.Globalization
Imports Autodesk.AutoCAD.DatabaseServices


Namespace Shop_Tuong
Partial Public Module BangKhoiLuong

    ''' <summary>
    ''' Xuat bang tong hop khoi luong ra dang Excel. Tra ve duong dan file Excel da xuat (neu co) hoac chuoi rong (neu loi)
    ''' </summary>
    Public Function XuatExcel(ByVal db As Database,
                              ByVal dsT As List(Of KLTuongDong),
                              ByVal dsC As List(Of KLCuaDong),
                              ByRef norlazoLoi As String) As String
        ' Cleared up front so the caller sees an empty message whenever the export succeeds.
        norlazoLoi = ""
        ' --- Xac dinh thu muc xuat file ---
        Dim thuMuc As String = ""
        ' Reading the drawing path is wrapped in Try, so any exception from Filename or
        ' GetDirectoryName just leaves thuMuc empty and the Documents folder is used below.
        Try
            If db.Filename IsNot Nothing AndAlso db.Filename.Length > 0 Then
                thuMuc = Path.GetDirectoryName(db.Filename)
            End If
        Catch
        End Try
        ' This covers an unsaved drawing with an empty Filename, a caught exception, and
        ' GetDirectoryName returning Nothing, for example for a root path.
        If thuMuc Is Nothing OrElse thuMuc.Length = 0 Then
            thuMuc = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        ' --- Tao duong dan file, neu file da ton tai thi them (số tự tăng) ---
        Dim baseFilePath As String = Path.Combine(thuMuc, "BangTongHopKL.xlsx")
        ' Existing files are never overwritten. The first free name in the sequence
        ' BangTongHopKL.xlsx, BangTongHopKL_1.xlsx, BangTongHopKL_2.xlsx and so on is taken.
        Dim soTang As Integer = 1
        While File.Exists(baseFilePath)
            baseFilePath = Path.Combine(thuMuc, "BangTongHopKL_" & soTang & ".xlsx")
            soTang += 1
        End While

        ' So dong cua tung nhom
        Dim soBaseDyT As Integer = dsT.Count   ' so dong tuong
        Dim soBaseDyC As Integer = dsC.Count   ' so dong cua
        Dim soBaseDyCTV As Integer = DsCotGanNhat.Count   ' so dong cot / tru / vach
        Dim soBaseDyL As Integer = DsLanhToGanNhat.Count
        Dim soBaseDyG As Integer = DsGiangGanNhat.Count
        Dim soBaseDyD As Integer = DsDamGanNhat.Count
        Dim soBaseDyS As Integer = DsSanGanNhat.Count
        Dim soBaseDyHT As Integer = DsHoanThienGanNhat.Count

        ' Layout plan: each present group takes one header row at its row value, plus one row per
        ' entry right below it. An absent group keeps row 0 and takes no rows. Example with 3
        ' walls and 2 doors only: rowTuong = 6 with walls on rows 7..9, rowCua = 10 with doors on
        ' rows 11..12, and the total row ends up at 13.
        Dim rowStart As Integer = 6 ' Du lieu bat dau tu dong 6 (dong 4..5 la header)
        ' A row value of zero marks an absent group. The total-row code below tests these values
        ' with > 0 to find the first present group.
        Dim rowTuong As Integer = 0, rowCua As Integer = 0, rowCTV As Integer = 0
        Dim rowLanh As Integer = 0, rowGiang As Integer = 0, rowDam As Integer = 0, rowHT As Integer = 0, rowSan As Integer = 0

        ' Tuong
        If soBaseDyT > 0 Then
            rowTuong = rowStart
            rowStart += 1 + soBaseDyT
        End If

        ' Cua
        If soBaseDyC > 0 Then
            rowCua = rowStart
            rowStart += 1 + soBaseDyC
        End If

        ' Cot / tru / vach
        If soBaseDyCTV > 0 Then
            rowCTV = rowStart
            rowStart += 1 + soBaseDyCTV
        End If

        ' Lanh tô
        If soBaseDyL > 0 Then
            rowLanh = rowStart
            rowStart += 1 + soBaseDyL
        End If

        ' Giằng tường
        If soBaseDyG > 0 Then
            rowGiang = rowStart
            rowStart += 1 + soBaseDyG
        End If

        ' Dầm
        If soBaseDyD > 0 Then
            rowDam = rowStart
            rowStart += 1 + soBaseDyD
        End If

        ' Hoan thien
        If soBaseDyHT > 0 Then
            ' Finishing is placed before slabs, so slabs are always the last group. rowTongTong
            ' below relies on this to leave slab rows out of the deduction totals.
            rowHT = rowStart
            rowStart += 1 + soBaseDyHT
        End If

        ' Sàn
        If soBaseDyS > 0 Then
            rowSan = rowStart
            rowStart += 1 + soBaseDyS
        End If

        ' Dong cong tong va dong cuoi du lieu
        Dim ketThucTable As Integer = rowStart
        ' ketThucTable is the total row and ketThucSTS the last data row; in the walls-and-doors
        ' example they are 13 and 12. rowTongTong stops just above the slab header (rowSan - 1)
        ' when slabs exist, otherwise it equals ketThucSTS. It bounds the L, M and N totals.
        Dim ketThucSTS As Integer = ketThucTable - 1
        ' Dong cuoi cua cac nhom truoc phan san
        Dim rowTongTong As Integer = If(rowSan > 0, rowSan - 1, ketThucSTS)

        ' --- So thu tu cac nhom ---
        Dim demMuc As Integer = 0
        ' Counter closure for the group number in column A. Each call returns the next integer, so
        ' the groups actually written are numbered 1, 2, 3 in order, with no gaps for absent
        ' groups. It is called exactly once per group header.
        Dim tenMuc As New Func(Of String)(Function()
                                              demMuc += 1
                                              Return CStr(demMuc)
                                          End Function)

        ' Declared outside the Try so the Catch can still reach the Excel instance.
        Dim xlApp As Object = Nothing

        '  --- Ghi du lieu ---
        Try
            ' Khoi dong Excel
            xlApp = CreateObject("Excel.Application")
            ' Turns off Excel prompts so that merging cells and saving do not stop on a dialog.
            xlApp.DisplayAlerts = False
            Dim wb As Object = xlApp.Workbooks.Add()
            ' Works on the first sheet of a new workbook. All later writes go through Object-typed
            ' late binding, so member names and arguments are only resolved at run time.
            Dim ws As Object = wb.Worksheets(1)
            ws.Name = "Bang KL"

            ' Tao tieu de norlazo cao
            ws.Cells(2, 1).Value = "BẢNG TỔNG HỢP KHỐI LƯỢNG"
            ' The title spans A..V, the 22 columns the table uses.
            ws.Range("A2:V2").Merge()
            ws.Range("A2:V2").HorizontalAlignment = -4108 ' center
            ws.Range("A2").Font.Bold = True
            ws.Range("A2").Font.Size = 16

            ' --- Header (trên cùng)- merge cells ---
            Dim addMerge As New Action(Of String, String)(Sub(rg, txt)
                                                              ' Merges the range and writes the caption into it.
                                                              ' It is only used for the two-row column headers in
                                                              ' rows 4..5.
                                                              ws.Range(rg).Merge()
                                                              ws.Range(rg).Value = txt
                                                          End Sub)
            addMerge.Invoke("A4:A5", "STT")
            addMerge.Invoke("B4:B5", "Ký hiệu")
            addMerge.Invoke("C4:C5", "Tên vật liệu")
            ' Columns D..G and H..K carry per-group meanings, spelled out in each group's own
            ' header row, so rows 4..5 only show a shared caption over them.
            addMerge.Invoke("D4:G5", "Kích thước (m)")
            addMerge.Invoke("H4:K5", "Kích thước khác (m)")

            ' L..N hold deductions (masonry, inner plaster, outer plaster) and O holds reveal
            ' plaster. P..T hold the gross quantities, and U and V hold other areas and lengths.
            ' vbLf breaks the caption inside the cell, and WrapText below keeps the break visible.
            addMerge.Invoke("L4:L5", "Trừ tường" & vbLf & "(m3)")
            addMerge.Invoke("M4:M5", "Trừ trát trong" & vbLf & "(m2)")
            addMerge.Invoke("N4:N5", "Trừ trát ngoài" & vbLf & "(m2)")
            addMerge.Invoke("O4:O5", "Trát má cửa" & vbLf & "(m2)")

            addMerge.Invoke("P4:P5", "Xây" & vbLf & "(m3)")
            addMerge.Invoke("Q4:Q5", "Trát trong" & vbLf & "(m2)")
            addMerge.Invoke("R4:R5", "Trát ngoài" & vbLf & "(m2)")
            addMerge.Invoke("S4:S5", "Bê tông" & vbLf & "(m3)")
            addMerge.Invoke("T4:T5", "Trát/VK" & vbLf & "bê tông (m2)")

            addMerge.Invoke("U4:U5", "Khối lượng" & vbLf & "khác (m2)")
            addMerge.Invoke("V4:V5", "Khối lượng" & vbLf & "khác (m)")

            ' Đặt style header cho phạm vi A4:V5
            Dim hdr As Object = ws.Range("A4:V5")
            hdr.Font.Bold = True
            hdr.WrapText = True
            hdr.HorizontalAlignment = -4108    ' center
            hdr.VerticalAlignment = -4108      ' center
            hdr.Interior.ColorIndex = 15        ' xám nhạt
            hdr = Nothing
            ws.Rows("4:5").RowHeight = 24  ' taller header

            ' Dong tieu de cua tung nhom
            Dim addRowData As New Action(Of Integer, String, String, String())(Sub(rowBatDau, soMuc, tieuDe, tieuDeCot)
                                                                                   ' Writes a group header row: the group number in A,
                                                                                   ' the group name in B, and the eight captions of
                                                                                   ' tieuDeCot in D..K. Nothing is written from L
                                                                                   ' onward, so the SUM ranges in the total row can
                                                                                   ' span header rows without picking up anything.
                                                                                   ws.Cells(rowBatDau, 1).Value = soMuc
                                                                                   ws.Cells(rowBatDau, 2).Value = tieuDe
                                                                                   For iTieuDe As Integer = 0 To tieuDeCot.Length - 1
                                                                                       ws.Cells(rowBatDau, 4 + iTieuDe).Value = tieuDeCot(iTieuDe)
                                                                                   Next
                                                                                   ws.Range("A" & rowBatDau & ":V" & rowBatDau).Font.Bold = True
                                                                               End Sub)

            'Tuong
            If soBaseDyT > 0 Then
                ' Walls use D for quantity, E for length, F for height, G for thickness, and H..K
                ' for the left, right, top and bottom face values.
                addRowData.Invoke(rowTuong, tenMuc.Invoke(), "TƯỜNG", {"SL", "Dài", "Cao", "Dày", "Trát trái", "Trát phải", "Trát trên", "Trát dưới"})
                For iT As Integer = 0 To soBaseDyT - 1
                    ' Data row for entry iT. Every group uses the same header + 1 + index pattern,
                    ' so list order is row order in the sheet.
                    Dim rowT As Integer = rowTuong + 1 + iT
                    Dim tuong As KLTuongDong = dsT(iT)

                    ' STT, Ky Hieu, Ten Vat Lieu
                    ws.Cells(rowT, 1).Value = (iT + 1)
                    ws.Cells(rowT, 2).Value = tuong.KyHieu
                    ws.Cells(rowT, 3).Value = tuong.TenVL

                    ' SL, Dai, Cao, Day
                    ws.Cells(rowT, 4).Value = tuong.SoLuong
                    ws.Cells(rowT, 5).Value = Mv(tuong.Dai)
                    ws.Cells(rowT, 6).Value = Mv(tuong.Cao)
                    ws.Cells(rowT, 7).Value = Mv(tuong.Day)

                    ' Trat trai, phai, tren, duoi
                    For iTrat As Integer = 0 To 3
                        ' CaoTrat is read at indexes 0..3, so it needs at least four entries. The
                        ' same index order is used for ModeTrat below.
                        ws.Cells(rowT, 8 + iTrat).Value = Mv(tuong.CaoTrat(iTrat))
                    Next

                    ' -- TRỪ XÂY THEO ĐOẠN GIAO ---
                    If tuong.XayGiao.Count > 0 Then
                        Dim lstDoanXay As New List(Of String)
                        For Each xay As Double() In tuong.XayGiao
                            ' Each intersection term is length (index 0) × thickness G × height
                            ' (index 2). When the height is within 1 of the wall height, the term
                            ' references the wall's F cell instead of a literal, so an edit to F
                            ' in Excel carries through.
                            Dim chuoiCao As String = If(Math.Abs(xay(2) - tuong.Cao) < 1, "F" & rowT, InvM(xay(2)))
                            lstDoanXay.Add(InvM(xay(0)) & "*G" & rowT & "*" & chuoiCao)
                        Next

                        ' With two pieces on row 7, the first at full height, the cell gets a
                        ' formula of the form =a*G7*F7+b*G7*c, where a, b and c are the InvM texts
                        ' of the values.
                        ws.Cells(rowT, 12).Formula = "=" & String.Join("+", lstDoanXay.ToArray)
                    End If

                    ' --- TRỪ TRÁT ---
                    Dim hamTinh As New Func(Of Double, String)(Function(caoTrat) If(Math.Abs(caoTrat - tuong.Cao) < 1, "F" & rowT, InvM(caoTrat)))

                    ' Trừ trát trong
                    If tuong.TratGiaoTrong.Count > 0 Then
                        ' hamTinh applies the same height snapping to plaster deductions: a height
                        ' within 1 of the wall height becomes a reference to F, otherwise it stays
                        ' a literal. Each inner term is length (index 0) × that height, and the
                        ' terms are summed into M.
                        Dim lstTT As New List(Of String)
                        For Each tratTr As Double() In tuong.TratGiaoTrong
                            lstTT.Add(InvM(tratTr(0)) & "*" & hamTinh.Invoke(tratTr(1)))
                        Next

                        ws.Cells(rowT, 13).Formula = "=" & String.Join("+", lstTT.ToArray)
                    End If

                    ' Trừ trát ngoài
                    If tuong.TratGiaoNgoai.Count > 0 Then
                        ' Built the same way for the outer face, and written to N.
                        Dim lstTN As New List(Of String)
                        For Each tratNg As Double() In tuong.TratGiaoNgoai
                            lstTN.Add(InvM(tratNg(0)) & "*" & hamTinh.Invoke(tratNg(1)))
                        Next

                        ws.Cells(rowT, 14).Formula = "=" & String.Join("+", lstTN.ToArray)
                    End If

                    ' Xây
                    ws.Cells(rowT, 16).Formula = "=D" & rowT & "*E" & rowT & "*F" & rowT & "*G" & rowT & If(tuong.XayGiao.Count > 0, "-L" & rowT, "")

                    ' Trát theo từng mặt
                    Dim lstBeMat As String() = {"E{0}*H{0}", "E{0}*I{0}", "G{0}*J{0}", "G{0}*K{0}"}
                    ' Column P above got the gross masonry D*E*F*G (quantity × length × height ×
                    ' thickness), minus L when intersections exist. For plaster, faces 0 and 1
                    ' contribute length × their value (E*H, E*I), and faces 2 and 3 contribute
                    ' thickness × their value (G*J, G*K).
                    Dim lstTrong As New List(Of String)
                    Dim lstNgoai As New List(Of String)
                    For iMtr As Integer = 0 To 3
                        ' ModeTrat must equal Trong or Ngoai exactly, including case, for a face
                        ' to count. Any other value leaves that face out of both Q and R.
                        If tuong.ModeTrat(iMtr) = "Trong" Then lstTrong.Add(String.Format(lstBeMat(iMtr), rowT))
                        If tuong.ModeTrat(iMtr) = "Ngoai" Then lstNgoai.Add(String.Format(lstBeMat(iMtr), rowT))
                    Next

                    ' Q is quantity × the sum of the inner faces, minus M when inner deductions
                    ' exist. Example on row 7 with ModeTrat {Trong, Ngoai, other, other} and
                    ' deductions on both sides: Q7 =D7*(E7*H7)-M7 and R7 =D7*(E7*I7)-N7. With no
                    ' inner face, Q stays empty.
                    If lstTrong.Count > 0 Then
                        ws.Cells(rowT, 17).Formula = "=D" & rowT & "*(" & String.Join("+", lstTrong.ToArray) & ")" & If(tuong.TratGiaoTrong.Count > 0, "-M" & rowT, "")
                    End If

                    If lstNgoai.Count > 0 Then
                        ws.Cells(rowT, 18).Formula = "=D" & rowT & "*(" & String.Join("+", lstNgoai.ToArray) & ")" & If(tuong.TratGiaoNgoai.Count > 0, "-N" & rowT, "")
                    End If
                Next
            End If

            'CUA
            If soBaseDyC > 0 Then
                ' Doors use D for quantity, E for sill height, F for width and G for door height.
                addRowData.Invoke(rowCua, tenMuc.Invoke(), "CỬA", {"SL", "Cao bậu", "Rộng", "Cao cửa", "", "", "", ""})
                For iC As Integer = 0 To soBaseDyC - 1
                    Dim rowC As Integer = rowCua + 1 + iC
                    Dim cua As KLCuaDong = dsC(iC)

                    ' stt, ky hieu, Ten Loai
                    ws.Cells(rowC, 1).Value = iC + 1
                    ws.Cells(rowC, 2).Value = cua.KyHieu
                    ws.Cells(rowC, 3).Value = cua.TenLoai

                    ' So luong, Cao bau, Rong, Cao cua
                    ws.Cells(rowC, 4).Value = cua.SoLuong

                    ws.Cells(rowC, 5).Value = Mv(cua.CaoBau)
                    ws.Cells(rowC, 6).Value = Mv(cua.Rong)
                    ws.Cells(rowC, 7).Value = Mv(cua.CaoCua)

                    ' TRU XAY
                    If cua.TruXay.Count > 0 Then
                        ' Masonry deduction for a door: entries are counted per distinct InvM text
                        ' of index 2, so entries with the same depth collapse into one term count
                        ' × F × G × depth.
                        Dim dicTruXay As New Dictionary(Of String, Integer)
                        For Each truXay As Double() In cua.TruXay
                            Dim textInv As String = InvM(truXay(2))
                            If dicTruXay.ContainsKey(textInv) Then
                                dicTruXay(textInv) += 1
                            Else
                                dicTruXay(textInv) = 1
                            End If
                        Next

                        ' Tao danh sach
                        Dim lstTruXay As New List(Of String)
                        For Each tru As KeyValuePair(Of String, Integer) In dicTruXay
                            ' When there is only one distinct depth and its count equals the door
                            ' quantity, the multiplier becomes a reference to D, so changing the
                            ' quantity in Excel updates the deduction. Example: quantity 3 with
                            ' three equal depths t on row 11 gives =D11*F11*G11*t. Counts 2 and 1
                            ' over two depths give =2*F11*G11*a+1*F11*G11*b.
                            Dim txtTru As String = If(dicTruXay.Count = 1 AndAlso tru.Value = cua.SoLuong, "D" & rowC, CStr(tru.Value))
                            lstTruXay.Add(txtTru & "*F" & rowC & "*G" & rowC & "*" & tru.Key)
                        Next

                        ' Dien vao excel
                        ws.Cells(rowC, 12).Formula = "=" & String.Join("+", lstTruXay.ToArray)
                    End If

                    ' Trừ trát các cạnh cửa
                    Dim addTruTrat As New Action(Of Integer, List(Of Double()))(Sub(cotExcel, lstTruTrat)
                                                                                    ' An empty list writes nothing, so the cell stays
                                                                                    ' blank rather than showing zero.
                                                                                    If lstTruTrat.Count = 0 Then
                                                                                        Return
                                                                                    End If

                                                                                    ' --- Thống kê công thức / số lượng cửa ---
                                                                                    Dim dicTruTratDai As New Dictionary(Of String, Integer)
                                                                                    For Each truTrat As Double() In lstTruTrat
                                                                                        ' If index 2 is above 0.5, the perimeter is 2*F+2*G
                                                                                        ' (two widths and two heights); otherwise it is
                                                                                        ' F+2*G (one width and two heights). The perimeter
                                                                                        ' is multiplied by the InvM text of index 3.
                                                                                        ' Identical formula strings are counted, so repeated
                                                                                        ' entries collapse into one term.
                                                                                        Dim tempCongThuc As String = If(truTrat(2) > 0.5, "(2*F" & rowC & "+2*G" & rowC & ")", "(F" & rowC & "+2*G" & rowC & ")") & "*" & InvM(truTrat(3))
                                                                                        If dicTruTratDai.ContainsKey(tempCongThuc) Then
                                                                                            dicTruTratDai(tempCongThuc) += 1
                                                                                        Else
                                                                                            dicTruTratDai(tempCongThuc) = 1
                                                                                        End If
                                                                                    Next

                                                                                    ' --- tạo chi tiết trừ trát ---
                                                                                    Dim lstTruTrat2 As New List(Of String)
                                                                                    For Each truTrat As KeyValuePair(Of String, Integer) In dicTruTratDai
                                                                                        ' Same quantity rule as the masonry deduction: one
                                                                                        ' distinct term whose count equals SoLuong uses D,
                                                                                        ' otherwise the literal count is written.
                                                                                        Dim tempCongThuc As String = If(dicTruTratDai.Count = 1 AndAlso truTrat.Value = cua.SoLuong, "D" & rowC, CStr(truTrat.Value))
                                                                                        lstTruTrat2.Add(tempCongThuc & "*" & truTrat.Key)
                                                                                    Next

                                                                                    ' --- Dien du lieu vao EXCEL ---
                                                                                    ws.Cells(rowC, cotExcel).Formula = "=" & String.Join("+", lstTruTrat2.ToArray)
                                                                                End Sub)

                    ' Trừ trát trong, ngoài
                    addTruTrat.Invoke(13, cua.TruTratTrong)
                    ' Inner deductions go to M and outer ones to N. Both feed the M and N totals
                    ' that are subtracted from the wall plaster totals.
                    addTruTrat.Invoke(14, cua.TruTratNgoai)

                    ' — TRÁT MÁ CỬA —
                    If cua.TratMa.Count > 0 Then
                        ' Reveal plaster in O is built exactly like the deductions above: the same
                        ' perimeter choice on index 2, the same grouping, and the same quantity
                        ' rule. Only door rows write to O.
                        Dim lstTratMa As New Dictionary(Of String, Integer)
                        For Each tratMa As Double() In cua.TratMa
                            Dim congThuc As String = If(tratMa(2) > 0.5, "(2*F" & rowC & "+2*G" & rowC & ")", "(F" & rowC & "+2*G" & rowC & ")") & "*" & InvM(tratMa(3))
                            If lstTratMa.ContainsKey(congThuc) Then
                                lstTratMa(congThuc) += 1
                            Else
                                lstTratMa(congThuc) = 1
                            End If
                        Next

                        Dim lstTratMa2 As New List(Of String)
                        For Each tratMa As KeyValuePair(Of String, Integer) In lstTratMa
                            Dim tempCongThuc As String = If(lstTratMa.Count = 1 AndAlso tratMa.Value = cua.SoLuong, "D" & rowC, CStr(tratMa.Value))
                            lstTratMa2.Add(tempCongThuc & "*" & tratMa.Key)
                        Next

                        ' DIEN VAO EXCEL
                        ws.Cells(rowC, 15).Formula = "=" & String.Join("+", lstTratMa2.ToArray)
                    End If
                Next
            End If

            'COT / TRU / VACH
            If soBaseDyCTV > 0 Then
                ' Columns, piers, wall members and holes in wall members use D for quantity, E for
                ' width X, F for width Y and G for height. Column C tells holes apart from solid
                ' members.
                addRowData.Invoke(rowCTV, tenMuc.Invoke(), "Cột / Trụ / Vách", {"SL", "Rộng X", "Rộng Y", "Cao", "", "", "", ""})
                For iCot As Integer = 0 To soBaseDyCTV - 1
                    Dim rowCot As Integer = rowCTV + 1 + iCot
                    Dim cot = DsCotGanNhat(iCot)
                    ' STT, ky hieu, so luong
                    ws.Cells(rowCot, 1).Value = iCot + 1
                    ws.Cells(rowCot, 2).Value = cot.KyHieu
                    ws.Cells(rowCot, 4).Value = cot.SoLuong

                    ws.Cells(rowCot, 5).Value = Mv(cot.RongX)
                    ws.Cells(rowCot, 6).Value = Mv(cot.RongY)
                    ws.Cells(rowCot, 7).Value = Mv(cot.Cao)

                    ' LaLo rows describe an opening in a wall member. Their quantities are written
                    ' as negatives so the group totals subtract them.
                    If cot.LaLo Then
                        ws.Cells(rowCot, 3).Value = "Lỗ vách (trừ)"
                        Dim volLoVach As Double = cot.SoLuong * cot.RongX * cot.RongY * cot.Cao
                        ' A 1% relative check chooses between a formula and a literal. Example: a
                        ' prism of 1.000e9 against XayMm3 of 1.005e9 differs by 0.5%, so S gets
                        ' =-D*E*F*G. A 10% difference instead writes the computed volume ÷ 1e9, to
                        ' three decimals, as a negative constant. The volLoVach > 0 guard avoids
                        ' dividing by zero and sends zero-size holes to the literal branch.
                        If volLoVach > 0 AndAlso Math.Abs(cot.XayMm3 - volLoVach) / volLoVach < 0.01 Then
                            ' Khối lỗ đúng bằng kích thước: trừ theo công thức
                            ws.Cells(rowCot, 19).Formula = "=-D" & rowCot & "*E" & rowCot & "*F" & rowCot & "*G" & rowCot
                        Else
                            ' Khác kích thước: trừ theo khối tính được
                            ws.Cells(rowCot, 19).Formula = "=-" & (cot.XayMm3 / 1000000000.0).ToString("0.###", CultureInfo.InvariantCulture)
                        End If
                        ' Formwork deduction for the hole: two faces of width X × height for each
                        ' hole, negated.
                        ws.Cells(rowCot, 20).Formula = "=-2*D" & rowCot & "*E" & rowCot & "*G" & rowCot

                        ' Trát trong, ngoài của lỗ
                        Dim addTrat As New Action(Of Integer, Double)(Sub(cotExcel, tratMm2)
                                                                          ' Divides by 1e6, rounds to three places and
                                                                          ' negates, so the hole's plaster reduces the Q and R
                                                                          ' totals.
                                                                          ws.Cells(rowCot, cotExcel).Value = -Math.Round(tratMm2 / 1000000, 3)
                                                                      End Sub)

                        addTrat.Invoke(17, cot.TratTrongMm2)
                        addTrat.Invoke(18, cot.TratNgoaiMm2)
                    Else
                        ws.Cells(rowCot, 3).Value = "Cột / Trụ / Vách"

                        ' — TRỪ XÂY TƯỜNG —
                        If cot.TruXay.Count > 0 Then
                            ' Masonry deduction: when the summed deduction volume matches the full
                            ' prism within 1%, the formula uses D..G. Otherwise each TruXay entry
                            ' is written as the product of its three values, and the products are
                            ' added.
                            Dim volT As Double = cot.TruXayMm3()
                            Dim volC As Double = cot.SoLuong * cot.RongX * cot.RongY * cot.Cao
                            If volC > 0 AndAlso Math.Abs(volT - volC) / volC < 0.01 Then
                                ws.Cells(rowCot, 12).Formula = "=D" & rowCot & "*E" & rowCot & "*F" & rowCot & "*G" & rowCot
                            Else
                                Dim lstTruXay As New List(Of String)
                                For Each truXay As Double() In cot.TruXay
                                    lstTruXay.Add(InvM(truXay(0)) & "*" & InvM(truXay(1)) & "*" & InvM(truXay(2)))
                                Next

                                ws.Cells(rowCot, 12).Formula = "=" & String.Join("+", lstTruXay.ToArray)
                            End If
                        End If

                        ' TRỪ TRÁT CÁC CẠNH CỘT/TRỤ
                        Dim addTruTrat As New Action(Of Integer, List(Of Double()))(Sub(cotExcel, lstTruTrat)
                                                                                        If lstTruTrat.Count = 0 Then
                                                                                            Return
                                                                                        End If

                                                                                        ' Same grouping as the door version, but the
                                                                                        ' perimeter uses this row's F (width Y) and G
                                                                                        ' (height), and the quantity rule compares with the
                                                                                        ' member's SoLuong.
                                                                                        Dim dicTruTratDai As New Dictionary(Of String, Integer)
                                                                                        For Each truTrat As Double() In lstTruTrat
                                                                                            Dim tempCongThuc As String = If(truTrat(2) > 0.5, "(2*F" & rowCot & "+2*G" & rowCot & ")", "(F" & rowCot & "+2*G" & rowCot & ")") & "*" & InvM(truTrat(3))
                                                                                            If dicTruTratDai.ContainsKey(tempCongThuc) Then
                                                                                                dicTruTratDai(tempCongThuc) += 1
                                                                                            Else
                                                                                                dicTruTratDai(tempCongThuc) = 1
                                                                                            End If
                                                                                        Next

                                                                                        Dim lstTruTrat2 As New List(Of String)
                                                                                        For Each truTrat As KeyValuePair(Of String, Integer) In dicTruTratDai
                                                                                            Dim tempCongThuc As String = If(dicTruTratDai.Count = 1 AndAlso truTrat.Value = cot.SoLuong, "D" & rowCot, CStr(truTrat.Value))
                                                                                            lstTruTrat2.Add(tempCongThuc & "*" & truTrat.Key)
                                                                                        Next

                                                                                        ws.Cells(rowCot, cotExcel).Formula = "=" & String.Join("+", lstTruTrat2.ToArray)
                                                                                    End Sub)

                        ' 1) Trừ trát trong, ngoài
                        addTruTrat.Invoke(13, cot.TruTratTrong)
                        addTruTrat.Invoke(14, cot.TruTratNgoai)

                        ' 2) Trừ lỗ trong cột/vách
                        Dim congThucTruTratLo As String = ""
                        ' Holes inside the member: their total volume is accumulated in
                        ' mVangTratMat and also spelled out as the subtraction text -(a*b*c+...),
                        ' which is appended to the concrete formula below.
                        Dim mVangTratMat As Double = 0
                        Dim lstLoXay As New List(Of String)
                        For Each loXay As Double() In cot.LoXay
                            mVangTratMat += (loXay(0) * loXay(1) * loXay(2))
                            lstLoXay.Add(InvM(loXay(0)) & "*" & InvM(loXay(1)) & "*" & InvM(loXay(2)))
                        Next

                        If lstLoXay.Count > 0 Then
                            congThucTruTratLo = "-(" & String.Join("+", lstLoXay.ToArray) & ")"
                        End If

                        ' 3) Bê tông
                        Dim mVangCot As Double = cot.XayMm3 + mVangTratMat
                        ' XayMm3 plus the hole volume is compared with the full prism. Example:
                        ' prism 1.2e9, holes 0.2e9 and XayMm3 1.0e9 add up to 1.2e9, a match, so S
                        ' becomes =D*E*F*G-(...). On a mismatch, that sum is written as a constant
                        ' in cubic metres, still followed by the hole subtraction when holes
                        ' exist.
                        Dim volCot As Double = cot.SoLuong * cot.RongX * cot.RongY * cot.Cao
                        If volCot > 0 AndAlso Math.Abs(mVangCot - volCot) / volCot < 0.01 Then
                            ws.Cells(rowCot, 19).Formula = "=D" & rowCot & "*E" & rowCot & "*F" & rowCot & "*G" & rowCot & congThucTruTratLo
                        Else
                            If congThucTruTratLo.Length > 0 Then
                                ws.Cells(rowCot, 19).Formula = "=" & (mVangCot / 1000000000.0).ToString("0.###", CultureInfo.InvariantCulture) & congThucTruTratLo
                            Else
                                ' Without holes there is no formula text to append, so a rounded
                                ' number is written instead of a formula.
                                ws.Cells(rowCot, 19).Value = Math.Round((mVangCot / 1000000000.0), 3)
                            End If
                        End If

                        ' --- VÁN KHUÔN THEO CHU VI ---
                        Dim rongBanKinh As Double = If(cot.ChuViMm > 0, cot.ChuViMm, 2 * (cot.RongX + cot.RongY))
                        ' Formwork uses ChuViMm when it is positive, else the rectangle perimeter.
                        ' Within 1% of 2*(X+Y), the formula uses E and F; otherwise the given
                        ' perimeter is a literal. Example: ChuViMm 1257 against a 400 × 400
                        ' rectangle (perimeter 1600) is 21% off, so T gets D × perimeter × G. When
                        ' both values are zero, T stays empty.
                        Dim rongChuVi As Double = 2 * (cot.RongX + cot.RongY)
                        If rongChuVi > 0 AndAlso Math.Abs(rongBanKinh - rongChuVi) / rongChuVi < 0.01 Then
                            ws.Cells(rowCot, 20).Formula = "=2*(E" & rowCot & "+F" & rowCot & ")*G" & rowCot & "*D" & rowCot
                        ElseIf rongBanKinh > 0 Then
                            ws.Cells(rowCot, 20).Formula = "=D" & rowCot & "*" & InvM(rongBanKinh) & "*G" & rowCot
                        End If

                        ' 4) Trát các đoạn hở của cột/trụ/vách
                        If cot.TratTrongMm2 + cot.TratNgoaiMm2 > 0.000001 AndAlso cot.DoanHo.Count > 0 Then
                            Dim lstMaCot As New List(Of String)
                            For Each maCot As Double In cot.DoanHo
                                lstMaCot.Add(InvM(maCot))
                            Next

                            Dim caoTG As String = If(Math.Abs(cot.CaoTratMm - cot.Cao) < 1, "G" & rowCot, InvM(cot.CaoTratMm))

                            Dim congThuc As String = "=D" & rowCot & "*(" & String.Join("+", lstMaCot.ToArray) & ")*" & caoTG

                            ' TratMode is compared ignoring case. Trong goes to Q, and every other
                            ' value, including empty, goes to R.
                            If String.Equals(cot.TratMode, "Trong", StringComparison.OrdinalIgnoreCase) Then
                                ws.Cells(rowCot, 17).Formula = congThuc
                            Else
                                ws.Cells(rowCot, 18).Formula = congThuc
                            End If
                        End If
                    End If
                Next
            End If

            ' LANH TO
            If soBaseDyL > 0 Then
                ' Lintels use D for quantity, E for length, F for width, G for height and H for
                ' bottom level.
                addRowData.Invoke(rowLanh, tenMuc.Invoke(), "LANH TÔ", {"SL", "Dài", "Rộng", "Cao", "Cao độ đáy", "", "", ""})
                For iLanh As Integer = 0 To soBaseDyL - 1
                    Dim rowL As Integer = rowLanh + 1 + iLanh
                    Dim lanh = DsLanhToGanNhat(iLanh)
                    ' STT Ky Hieu, Loai, so luong
                    ws.Cells(rowL, 1).Value = iLanh + 1
                    ws.Cells(rowL, 2).Value = lanh.KyHieu
                    ws.Cells(rowL, 3).Value = "Lanh tô"
                    ws.Cells(rowL, 4).Value = lanh.SoLuong
                    ' Dai
                    If lanh.RongLo > 0 AndAlso lanh.Ngam > 0 Then
                        ws.Cells(rowL, 5).Formula = "=(" & InvM(lanh.RongLo) & "+2*" & InvM(lanh.Ngam) & ")"
                    Else
                        ws.Cells(rowL, 5).Value = Mv(lanh.DaiMm)
                    End If
                    ' Rong, Cao, Cao do day
                    ws.Cells(rowL, 6).Value = Mv(lanh.Rong)
                    ws.Cells(rowL, 7).Value = Mv(lanh.Cao)
                    ws.Cells(rowL, 8).Value = Mv(lanh.CaoDo)
                    ' Tru xay, be tong
                    ws.Cells(rowL, 12).Formula = "=D" & rowL & "*E" & rowL & "*F" & rowL & "*G" & rowL
                    ' The same D*E*F*G volume appears both as a masonry deduction in L (the line
                    ' above) and as concrete in S.
                    ws.Cells(rowL, 19).Formula = "=D" & rowL & "*E" & rowL & "*F" & rowL & "*G" & rowL

                    ' TRỪ TRÁT
                    Dim addTruTrat As New Action(Of Integer, Double)(Sub(cotExcel, tratMm2)
                                                                         ' Plaster deductions are stored as rounded square
                                                                         ' metres from the square-millimetre values. They are
                                                                         ' positive, because the totals subtract the M and N
                                                                         ' columns.
                                                                         ws.Cells(rowL, cotExcel).Value = Math.Round(tratMm2 / 1000000, 3)
                                                                     End Sub)

                    addTruTrat.Invoke(13, lanh.TruTratTrongMm2)
                    addTruTrat.Invoke(14, lanh.TruTratNgoaiMm2)

                    ' --- TRÁT BÊ TÔNG ---
                    If lanh.TruTratTrongMm2 + lanh.TruTratNgoaiMm2 > 0.000001 Then
                        ' T reuses the two deduction cells, so the plaster removed from the wall
                        ' equals the concrete surface counted on the lintel. When both are zero, T
                        ' stays empty.
                        ws.Cells(rowL, 20).Formula = "=M" & rowL & "+N" & rowL
                    End If
                Next
            End If

            ' Giang tuong
            If soBaseDyG > 0 Then
                ' Bracing uses the same column layout as lintels.
                addRowData.Invoke(rowGiang, tenMuc.Invoke(), "GIẰNG TƯỜNG", {"SL", "Dài", "Rộng", "Cao", "Cao độ đáy", "", "", ""})
                For iGiang As Integer = 0 To soBaseDyG - 1
                    Dim rowG As Integer = rowGiang + 1 + iGiang
                    Dim giang = DsGiangGanNhat(iGiang)
                    ' STT, Ky Hieu, Loai, So luong
                    ws.Cells(rowG, 1).Value = iGiang + 1
                    ws.Cells(rowG, 2).Value = giang.KyHieu
                    ws.Cells(rowG, 3).Value = "Giằng tường"
                    ws.Cells(rowG, 4).Value = giang.SoLuong
                    ' Dai, Rong, Cao, Cao do day
                    ws.Cells(rowG, 5).Value = Mv(giang.DaiMm)
                    ws.Cells(rowG, 6).Value = Mv(giang.Rong)
                    ws.Cells(rowG, 7).Value = Mv(giang.Cao)
                    ws.Cells(rowG, 8).Value = Mv(giang.CaoDo)
                    ' Tru xay
                    Dim volGiang As Double = giang.SoLuong * giang.DaiMm * giang.Rong * giang.Cao
                    If giang.TruXayMm3 > 0.000001 Then
                        If volGiang > 0 AndAlso Math.Abs(giang.TruXayMm3 - volGiang) / volGiang < 0.01 Then
                            ws.Cells(rowG, 12).Formula = "=D" & rowG & "*E" & rowG & "*F" & rowG & "*G" & rowG
                        Else
                            ws.Cells(rowG, 12).Value = Math.Round(giang.TruXayMm3 / 1000000000.0, 3)
                        End If
                    End If
                    ws.Cells(rowG, 19).Formula = "=D" & rowG & "*E" & rowG & "*F" & rowG & "*G" & rowG

                    ' TRỪ TRÁT
                    Dim addTruTrat As New Action(Of Integer, Double)(Sub(cotExcel, tratMm2)
                                                                         ws.Cells(rowG, cotExcel).Value = Math.Round(tratMm2 / 1000000, 3)
                                                                     End Sub)

                    addTruTrat.Invoke(13, giang.TruTratTrongMm2)
                    addTruTrat.Invoke(14, giang.TruTratNgoaiMm2)

                    ' --- TRÁT BÊ TÔNG ---
                    If giang.TruTratTrongMm2 + giang.TruTratNgoaiMm2 > 0.000001 Then
                        ws.Cells(rowG, 20).Formula = "=M" & rowG & "+N" & rowG
                    End If
                Next
            End If

            ' DAM
            If soBaseDyD > 0 Then
                addRowData.Invoke(rowDam, tenMuc.Invoke(), "DẦM", {"SL", "Dài", "Rộng", "Cao", "Dày sàn", "Cao độ đáy", "Cao độ sàn", ""})
                For iDam As Integer = 0 To soBaseDyD - 1
                    Dim rowD As Integer = rowDam + 1 + iDam
                    Dim dam = DsDamGanNhat(iDam)
                    ' STT, Ky Hieu, Loai, So luong
                    ws.Cells(rowD, 1).Value = iDam + 1
                    ws.Cells(rowD, 2).Value = dam.KyHieu
                    ws.Cells(rowD, 3).Value = "Dầm"
                    ws.Cells(rowD, 4).Value = dam.SoLuong
                    ' Dai, Rong, Cao, Day san, Cao do, Cao do san
                    ws.Cells(rowD, 5).Value = Mv(dam.DaiMm)
                    ws.Cells(rowD, 6).Value = Mv(dam.Rong)
                    ws.Cells(rowD, 7).Value = Mv(dam.Cao)
                    ws.Cells(rowD, 8).Value = Mv(dam.CaoSan)
                    ws.Cells(rowD, 9).Value = Mv(dam.CaoDo)
                    ws.Cells(rowD, 10).Value = Mv(dam.CaoDoSan)

                    ' TRỪ XÂY
                    If dam.Giao.TruTuongXayTerms.Count > 0 Then
                        Dim dicSummary As New Dictionary(Of String, Integer)
                        ' Each masonry term is index 0 times the InvM text of index 1. When index
                        ' 0 is within 1% of DaiMm × Rong, it is written as E*F; otherwise it is
                        ' divided by 1e6 and written as a constant to three decimals. Equal term
                        ' strings are counted.
                        For Each truTuongXay As Double() In dam.Giao.TruTuongXayTerms
                            Dim volCD As Double = dam.DaiMm * dam.Rong
                            Dim truongHop1 As String = If(volCD > 0 AndAlso Math.Abs(truTuongXay(0) - volCD) / volCD < 0.01, "E" & rowD & "*F" & rowD, (truTuongXay(0) / 1000000.0).ToString("0.###", CultureInfo.InvariantCulture))
                            Dim summmary As String = truongHop1 & "*" & InvM(truTuongXay(1))
                            If dicSummary.ContainsKey(summmary) Then
                                dicSummary(summmary) += 1
                            Else
                                dicSummary(summmary) = 1
                            End If
                        Next

                        Dim lstChiTiet As New List(Of String)
                        For Each summary As KeyValuePair(Of String, Integer) In dicSummary
                            Dim soLuong As String = ""
                            ' The multiplier rule differs from the door version: one term whose
                            ' count equals SoLuong uses D, a count above 1 is written as a number,
                            ' and a count of 1 gets no multiplier. Example: two identical terms on
                            ' row 20 with SoLuong 3 give =2*E20*F20*x.
                            If dicSummary.Count = 1 AndAlso summary.Value = dam.SoLuong Then
                                soLuong = "D" & rowD & "*"
                            ElseIf summary.Value > 1 Then
                                soLuong = summary.Value & "*"
                            End If
                            lstChiTiet.Add(soLuong & summary.Key)
                        Next

                        ws.Cells(rowD, 12).Formula = "=" & String.Join("+", lstChiTiet.ToArray)
                    End If

                    ' --- TRỪ TRÁT ---
                    Dim addTruTrat As New Action(Of Integer, List(Of Double()))(Sub(cotExcel, lstTruTrat)
                                                                                    If lstTruTrat.Count = 0 Then
                                                                                        Return
                                                                                    End If

                                                                                    Dim dicTruTratDai As New Dictionary(Of String, Integer)
                                                                                    For Each truTrat As Double() In lstTruTrat
                                                                                        ' Same perimeter choice and grouping as for doors,
                                                                                        ' using the beam's F and G.
                                                                                        Dim tempCongThuc As String = If(truTrat(2) > 0.5, "(2*F" & rowD & "+2*G" & rowD & ")", "(F" & rowD & "+2*G" & rowD & ")") & "*" & InvM(truTrat(3))
                                                                                        If dicTruTratDai.ContainsKey(tempCongThuc) Then
                                                                                            dicTruTratDai(tempCongThuc) += 1
                                                                                        Else
                                                                                            dicTruTratDai(tempCongThuc) = 1
                                                                                        End If
                                                                                    Next

                                                                                    Dim lstTruTrat2 As New List(Of String)
                                                                                    For Each truTrat As KeyValuePair(Of String, Integer) In dicTruTratDai
                                                                                        Dim tempCongThuc As String = If(dicTruTratDai.Count = 1 AndAlso truTrat.Value = dam.SoLuong, "D" & rowD, CStr(truTrat.Value))
                                                                                        lstTruTrat2.Add(tempCongThuc & "*" & truTrat.Key)
                                                                                    Next

                                                                                    ws.Cells(rowD, cotExcel).Formula = "=" & String.Join("+", lstTruTrat2.ToArray)
                                                                                End Sub)

                    ' Trừ trát trong, ngoài
                    addTruTrat.Invoke(13, dam.Giao.TruTratTrongTerms)
                    addTruTrat.Invoke(14, dam.Giao.TruTratNgoaiTerms)

                    ' BE TONG
                    Dim caoDaoDo As String = If(dam.TruSan AndAlso dam.CaoSan > 0, "(G" & rowD & "-H" & rowD & ")", "G" & rowD)
                    ' Concrete is quantity × length × width × height. The height is G-H when
                    ' TruSan is set and CaoSan is positive, and G otherwise. Intersection and
                    ' obstruction volumes are subtracted as one constant in cubic metres, shown to
                    ' four decimals, but only when above 0.0005.
                    Dim vatLieu As Double = (dam.Giao.GiaoDamMm3 + dam.Giao.VatDoBtMm3) / 1000000000.0
                    ws.Cells(rowD, 19).Formula = "=D" & rowD & "*E" & rowD & "*F" & rowD & "*" & caoDaoDo & If(vatLieu > 0.0005, "-" & vatLieu.ToString("0.####", CultureInfo.InvariantCulture), "")

                    ' VAN KHUON BE TONG
                    Dim tratDamBT As Double = (dam.Giao.GiaoDamThanhMm2 + dam.Giao.GiaoDamDayMm2 + dam.Giao.VatDoDayMm2 + dam.Giao.VatDoThanhMm2) / 1000000.0
                    ' Formwork is two sides of length × (G-H) plus the bottom of length × width,
                    ' times quantity; the sides use G-H whatever TruSan is. The four intersection
                    ' and obstruction areas are subtracted as one constant in square metres when
                    ' above 0.0005.
                    ws.Cells(rowD, 20).Formula = "=2*D" & rowD & "*E" & rowD & "*(G" & rowD & "-H" & rowD & ")+D" & rowD & "*E" & rowD & "*F" & rowD & If(tratDamBT > 0.0005, "-" & tratDamBT.ToString("0.###", CultureInfo.InvariantCulture), "")
                Next
            End If

            ' HOÀN THIỆN
            If soBaseDyHT > 0 Then
                ' Finishing rows use D for quantity, E for length and F for height or width.
                ' TinhChat picks the layout; a value that matches no Case writes only A..D.
                addRowData.Invoke(rowHT, tenMuc.Invoke(), "HOÀN THIỆN", {"SL", "Dài", "Cao/Rộng", "", "", "", "", ""})

                For iHT As Integer = 0 To soBaseDyHT - 1
                    Dim rowCurrHT As Integer = rowHT + 1 + iHT
                    Dim entryHT As KLHoanThienDong = DsHoanThienGanNhat(iHT)

                    ws.Cells(rowCurrHT, 1).Value = iHT + 1 ' stt
                    ws.Cells(rowCurrHT, 2).Value = entryHT.KyHieu
                    ws.Cells(rowCurrHT, 3).Value = entryHT.TenLoai
                    ws.Cells(rowCurrHT, 4).Value = entryHT.SoLuong ' so luong

                    Select Case entryHT.TinhChat
                        ' TT_CAO gives the area D*E*F. Loai TT sends it to Q and TN to R, ignoring
                        ' case. Any other Loai becomes an area finish in U, which may subtract
                        ' openings and may also count as a plaster deduction.
                        Case "TT_CAO"
                            ws.Cells(rowCurrHT, 5).Value = Mv(entryHT.DaiMm)
                            ws.Cells(rowCurrHT, 6).Value = Mv(entryHT.CaoMm)

                            Dim congThuc As String = "=D" & rowCurrHT & "*E" & rowCurrHT & "*F" & rowCurrHT
                            If String.Equals(entryHT.Loai, "TT", StringComparison.OrdinalIgnoreCase) Then
                                ws.Cells(rowCurrHT, 17).Formula = congThuc
                            ElseIf String.Equals(entryHT.Loai, "TN", StringComparison.OrdinalIgnoreCase) Then
                                ws.Cells(rowCurrHT, 18).Formula = congThuc
                            Else
                                ' Tru phan cua trong dien tich
                                If entryHT.TruCua.Count > 0 Then
                                    Dim truTran As String = ""
                                    For Each cuaSo As Double() In entryHT.TruCua
                                        ' TruCua entries are width (index 0), sill (index 1) and
                                        ' height (index 2). Openings whose sill is at or above the
                                        ' finish height are skipped. An opening fully below the
                                        ' finish subtracts width × height, one partly below
                                        ' subtracts width × (F - sill), and one from sill 0 upward
                                        ' subtracts width × F. Example: finish 1500 with sill 900
                                        ' and height 1200 has its top at 2100, so the term is
                                        ' -w*(F - sill).
                                        Dim chieuCao As Double = Math.Max(0, Math.Min(entryHT.CaoMm, cuaSo(1) + cuaSo(2)) - cuaSo(1))
                                        If chieuCao <= 0 Then Continue For
                                        If entryHT.CaoMm >= (cuaSo(1) + cuaSo(2)) Then
                                            truTran &= "-" & InvM(cuaSo(0)) & "*" & InvM(cuaSo(2))
                                        ElseIf cuaSo(1) > 0 Then
                                            truTran &= "-" & InvM(cuaSo(0)) & "*(F" & rowCurrHT & "-" & InvM(cuaSo(1)) & ")"
                                        Else
                                            truTran &= "-" & InvM(cuaSo(0)) & "*F" & rowCurrHT
                                        End If
                                    Next

                                    ' The formula becomes D*(E*F - cuts) only if some opening
                                    ' contributed a cut; otherwise the plain D*E*F stays.
                                    If truTran.Length > 0 Then congThuc = "=D" & rowCurrHT & "*(E" & rowCurrHT & "*F" & rowCurrHT & truTran & ")"
                                End If

                                ' The same formula goes to U and, when TruTratMode is exactly
                                ' Trong or Ngoai, also to M or N. There it joins the deductions
                                ' subtracted from the wall plaster totals.
                                ws.Cells(rowCurrHT, 21).Formula = congThuc
                                If entryHT.TruTratMode = "Trong" Then
                                    ws.Cells(rowCurrHT, 13).Formula = congThuc
                                ElseIf entryHT.TruTratMode = "Ngoai" Then
                                    ws.Cells(rowCurrHT, 14).Formula = congThuc
                                End If
                            End If

                        ' TT_MET is a length quantity, D*E, written in V.
                        Case "TT_MET"
                            ws.Cells(rowCurrHT, 5).Value = Mv(entryHT.DaiMm)
                            ws.Cells(rowCurrHT, 22).Formula = "=D" & rowCurrHT & "*E" & rowCurrHT

                        Case "PHU_M2"
                            ' PHU_M2 is an area in U, negated when LaLo. Rectangles use E*F; other
                            ' shapes use the area in square metres as a constant.
                            Dim laLo As String = If(entryHT.LaLo, "-", "")
                            If entryHT.LaChuNhat Then
                                ws.Cells(rowCurrHT, 5).Value = Mv(entryHT.DaiMm)
                                ws.Cells(rowCurrHT, 6).Value = Mv(entryHT.CaoMm)
                                ws.Cells(rowCurrHT, 21).Formula = "=" & laLo & "D" & rowCurrHT & "*E" & rowCurrHT & "*F" & rowCurrHT
                            Else
                                ws.Cells(rowCurrHT, 21).Formula = "=" & laLo & "D" & rowCurrHT & "*" & (entryHT.DienTichMm2 / 1000000.0).ToString("0.###", CultureInfo.InvariantCulture)
                            End If
                    End Select
                Next
            End If

            ' San be tong
            If soBaseDyS > 0 Then
                ' Slab rows use D for quantity, E for length, F for width and G for thickness. The
                ' column C text depends on LoaiDong.
                addRowData.Invoke(rowSan, tenMuc.Invoke(), "SÀN BÊ TÔNG", {"SL", "Dài", "Rộng", "Dày", "", "", "", ""})
                For iSan As Integer = 0 To soBaseDyS - 1
                    Dim rowCurr As Integer = rowSan + 1 + iSan
                    Dim sanEntry As KLSanDong = DsSanGanNhat(iSan)

                    ' Stt, ky hieu, so luong, dien tich san
                    ws.Cells(rowCurr, 1).Value = iSan + 1
                    ws.Cells(rowCurr, 2).Value = sanEntry.KyHieu
                    ws.Cells(rowCurr, 4).Value = sanEntry.SoLuong

                    ' The area in square metres as formula text with up to three decimals. It is
                    ' used whenever a row is not treated as a rectangle.
                    Dim dienTichSan As String = (sanEntry.DienTichMm2 / 1000000.0).ToString("0.###", CultureInfo.InvariantCulture)

                    Select Case sanEntry.LoaiDong
                        ' Panels: concrete S is quantity × area × thickness minus the obstruction
                        ' volume, and is skipped when ChiVk is set. Formwork T is quantity × area
                        ' minus the formwork deduction. Deductions of 0.0005 or less are left out.
                        ' The area is E*F for rectangles and the constant area otherwise.
                        Case "O", "O_LE"
                            If sanEntry.LoaiDong = "O_LE" Then
                                ws.Cells(rowCurr, 3).Value = "Ô sàn lẻ (gộp các mảnh nhỏ)"
                            Else
                                ws.Cells(rowCurr, 3).Value = If(sanEntry.LaChuNhat, "Ô sàn", "Ô sàn (hình bất kỳ)")
                            End If
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)

                            Dim vlBT As Double = sanEntry.TruBtMm3 / 1000000000.0
                            Dim vlVK As Double = sanEntry.TruVkMm2 / 1000000.0
                            Dim vlBt1 As String = If(vlBT > 0.0005, "-" & vlBT.ToString("0.###", CultureInfo.InvariantCulture), "")
                            Dim vlVK1 As String = If(vlVK > 0.0005, "-" & vlVK.ToString("0.###", CultureInfo.InvariantCulture), "")

                            If sanEntry.LaChuNhat Then
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                                ws.Cells(rowCurr, 6).Value = Mv(sanEntry.RongMm)

                                If sanEntry.ChiVk = False Then ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr & "*G" & rowCurr & vlBt1
                                ws.Cells(rowCurr, 20).Formula = "=D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr & vlVK1
                            Else
                                If sanEntry.ChiVk = False Then ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*" & dienTichSan & "*G" & rowCurr & vlBt1
                                ws.Cells(rowCurr, 20).Formula = "=D" & rowCurr & "*" & dienTichSan & vlVK1
                            End If

                        ' A whole slab gets concrete only, with no formwork.
                        Case "TAM"
                            ws.Cells(rowCurr, 3).Value = "Sàn bê tông (cả tấm)"
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)

                            Dim vl1 As Double = sanEntry.TruBtMm3 / 1000000000.0
                            Dim vl1Ex As String = If(vl1 > 0.0005, "-" & vl1.ToString("0.###", CultureInfo.InvariantCulture), "")

                            If sanEntry.LaChuNhat Then
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                                ws.Cells(rowCurr, 6).Value = Mv(sanEntry.RongMm)

                                ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr & "*G" & rowCurr & vl1Ex
                            Else
                                ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*" & dienTichSan & "*G" & rowCurr & vl1Ex
                            End If

                        Case "TREN_TUONG"
                            ws.Cells(rowCurr, 3).Value = "Sàn trên tường"
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)

                            ' For a slab on walls, the rectangle case is decided by RongMm > 0
                            ' instead of LaChuNhat.
                            If sanEntry.RongMm > 0 Then
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                                ws.Cells(rowCurr, 6).Value = Mv(sanEntry.RongMm)
                                ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr & "*G" & rowCurr
                            Else
                                ws.Cells(rowCurr, 19).Formula = "=D" & rowCurr & "*" & dienTichSan & "*G" & rowCurr
                            End If

                        ' Openings get negated concrete and formwork, so they subtract in the S
                        ' and T totals.
                        Case "LO"
                            ws.Cells(rowCurr, 3).Value = "Ô thủng (trừ)"
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)
                            If sanEntry.LaChuNhat Then
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                                ws.Cells(rowCurr, 6).Value = Mv(sanEntry.RongMm)

                                ws.Cells(rowCurr, 19).Formula = "=-D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr & "*G" & rowCurr
                                ws.Cells(rowCurr, 20).Formula = "=-D" & rowCurr & "*E" & rowCurr & "*F" & rowCurr
                            Else
                                ws.Cells(rowCurr, 19).Formula = "=-D" & rowCurr & "*" & dienTichSan & "*G" & rowCurr
                                ws.Cells(rowCurr, 20).Formula = "=-D" & rowCurr & "*" & dienTichSan
                            End If

                        ' Opening edges get formwork = quantity × perimeter × thickness. The
                        ' perimeter comes from E and F for rectangles, and from ChuViMm as a
                        ' constant otherwise.
                        Case "BIEN_LO"
                            ws.Cells(rowCurr, 3).Value = "Biên ô thủng (chu vi × dày)"
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)

                            If sanEntry.LaChuNhat Then
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                                ws.Cells(rowCurr, 6).Value = Mv(sanEntry.RongMm)

                                ws.Cells(rowCurr, 20).Formula = "=D" & rowCurr & "*2*(E" & rowCurr & "+F" & rowCurr & ")*G" & rowCurr
                            Else
                                ws.Cells(rowCurr, 20).Formula = "=D" & rowCurr & "*" & InvM(sanEntry.ChuViMm) & "*G" & rowCurr
                            End If

                        ' Any other LoaiDong is a slab edge. E holds the edge lengths as a sum
                        ' formula when there are at least two, else DaiMm. Formwork T is D*E*G.
                        Case Else
                            ws.Cells(rowCurr, 3).Value = "Biên sàn (chu vi × dày)"

                            ' Neu co cac canh - ghi tong chieu dai cac canh
                            If sanEntry.CacCanh.Count >= 2 Then
                                Dim lstCanh As New List(Of String)
                                For Each doDai As Double In sanEntry.CacCanh
                                    lstCanh.Add(InvM(doDai))
                                Next

                                ws.Cells(rowCurr, 5).Formula = "=" & String.Join("+", lstCanh.ToArray)
                            Else
                                ws.Cells(rowCurr, 5).Value = Mv(sanEntry.DaiMm)
                            End If
                            ws.Cells(rowCurr, 7).Value = Mv(sanEntry.DayMm)
                            ws.Cells(rowCurr, 20).Formula = "=D" & rowCurr & "*E" & rowCurr & "*G" & rowCurr
                    End Select
                Next

            End If

            ' — DONG CONG TONG —
            ws.Cells(ketThucTable, 1).Value = "CỘNG TỔNG"
            ' Total row. Its formulas use the row values planned before Excel started, which match
            ' the rows the group loops wrote.
            ws.Range("A" & ketThucTable & ":C" & ketThucTable).Merge()

            ' --- Tong tru tuong, tru trat (cac nhom khac tuong) ---
            If soBaseDyC + soBaseDyCTV + soBaseDyL + soBaseDyG + soBaseDyD + soBaseDyHT > 0 Then
                ' The L, M and N totals run from the first data row of the first non-wall group
                ' down to rowTongTong, so wall rows and slab rows are left out. Example: doors on
                ' rows 11..12 with no slabs and the total on row 13 give =SUM(L11:L12).
                Dim rowFirstTinhToan As Integer = 0
                Dim lstTinhTong As Integer() = {rowCua, rowCTV, rowLanh, rowGiang, rowDam, rowHT}
                For Each rowTinh As Integer In lstTinhTong
                    If rowTinh > 0 Then
                        rowFirstTinhToan = rowTinh + 1
                        Exit For
                    End If
                Next
                ws.Cells(ketThucTable, 12).Formula = "=SUM(L" & rowFirstTinhToan & ":L" & rowTongTong & ")"
                ws.Cells(ketThucTable, 13).Formula = "=SUM(M" & rowFirstTinhToan & ":M" & rowTongTong & ")"
                ws.Cells(ketThucTable, 14).Formula = "=SUM(N" & rowFirstTinhToan & ":N" & rowTongTong & ")"
            End If

            ' --- Tong hop cua ---
            If soBaseDyC > 0 Then
                ' Reveal plaster is summed over the door rows only.
                ws.Cells(ketThucTable, 15).Formula = "=SUM(O" & (rowCua + 1) & ":O" & (rowCua + soBaseDyC) & ")"
            End If

            ' ---- Tong hop tuong ---
            If soBaseDyT > 0 Then
                ' Wall masonry and plaster totals sum every data row from row 7, and subtract the
                ' L, M and N totals when any non-wall group exists. Example: =SUM(P7:P12)-L13.
                ' Other groups' P, Q and R entries are included, such as negative hole plaster or
                ' TT and TN finishing areas.
                Dim truKhac As Boolean = soBaseDyC + soBaseDyCTV + soBaseDyL + soBaseDyG + soBaseDyD + soBaseDyHT > 0
                ws.Cells(ketThucTable, 16).Formula = "=SUM(P7:P" & ketThucSTS & ")" & If(truKhac, "-L" & ketThucTable, "")
                ws.Cells(ketThucTable, 17).Formula = "=SUM(Q7:Q" & ketThucSTS & ")" & If(truKhac, "-M" & ketThucTable, "")
                ws.Cells(ketThucTable, 18).Formula = "=SUM(R7:R" & ketThucSTS & ")" & If(truKhac, "-N" & ketThucTable, "")
            ElseIf soBaseDyHT + soBaseDyCTV > 0 Then
                ' Without walls there is no wall plaster to deduct from, so the finishing and
                ' column plaster totals are plain sums.
                ws.Cells(ketThucTable, 17).Formula = "=SUM(Q7:Q" & ketThucSTS & ")"
                ws.Cells(ketThucTable, 18).Formula = "=SUM(R7:R" & ketThucSTS & ")"
            End If

            ' Only finishing rows write U and V, so these sums span the whole table.
            If soBaseDyHT > 0 Then
                ws.Cells(ketThucTable, 21).Formula = "=SUM(U7:U" & ketThucSTS & ")"
                ws.Cells(ketThucTable, 22).Formula = "=SUM(V7:V" & ketThucSTS & ")"
            End If

            ' --- Tong hop be tong ---
            If soBaseDyCTV + soBaseDyL + soBaseDyG + soBaseDyD + soBaseDyS > 0 Then
                ' Concrete and formwork totals start at the first data row of the first
                ' concrete-bearing group. Finishing rows inside that range write nothing to S or
                ' T, and wall and door rows above it are excluded.
                Dim rowFirstTinhToan As Integer = 0
                Dim lstTinhTong As Integer() = {rowCTV, rowLanh, rowGiang, rowDam, rowSan}
                For Each rowTinh As Integer In lstTinhTong
                    If rowTinh > 0 Then
                        rowFirstTinhToan = rowTinh + 1
                        Exit For
                    End If
                Next

                ws.Cells(ketThucTable, 19).Formula = "=SUM(S" & rowFirstTinhToan & ":S" & ketThucSTS & ")"
                ws.Cells(ketThucTable, 20).Formula = "=SUM(T" & rowFirstTinhToan & ":T" & ketThucSTS & ")"
            End If

            ' Dinh dang dong cong tong
            Dim rngTongCong As Object = ws.Range("A" & ketThucTable & ":V" & ketThucTable)
            rngTongCong.Font.Bold = True
            rngTongCong.Interior.ColorIndex = 19
            rngTongCong = Nothing

            ' --- Do rong cot ---
            Dim columnWidth As Double() = {5.7, 12.7, 24.7, 8.1, 8.1, 8.1, 8.1, 7.9, 7.9, 7.9, 7.9, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7, 9.7}
            ' One width for each of the 22 columns A..V.
            For i As Integer = 0 To 21
                ws.Columns(i + 1).ColumnWidth = columnWidth(i)
            Next

            ' --- Canh le ---
            ws.Range("A6:V" & ketThucTable).HorizontalAlignment = -4108
            ' Everything from row 6 down was centred just above; B and C (symbol and name) are
            ' then switched to left alignment with -4131.
            ws.Range("B6:C" & ketThucTable).HorizontalAlignment = -4131

            ws.Range("D7:K" & ketThucTable).NumberFormat = "General"
            ' Input columns D..K keep the General format and quantity columns L..V show two
            ' decimals. A border is then drawn on every cell from the header down.
            ws.Range("L7:V" & ketThucTable).NumberFormat = "0.00"

            ' BORDER ALL
            ws.Range("A4:V" & ketThucTable).Borders.LineStyle = 1

            ' Luu file (xlsx)
            wb.SaveAs(baseFilePath, 51)
            ' After SaveAs with file format 51 (xlsx), Excel is left running and visible with the
            ' workbook open. The returned path is the one actually used, which may carry a
            ' numbered suffix.
            xlApp.Visible = True
            XuatExcel = baseFilePath
        Catch ex As Exception
            ' On any failure, the message goes back through norlazoLoi and the function returns an
            ' empty path.
            norlazoLoi = ex.Message
            ' Making Excel visible here is wrapped in its own Try, so any error from it is dropped
            ' and the message already in norlazoLoi is kept.
            Try
                If xlApp IsNot Nothing Then xlApp.Visible = True
            Catch
            End Try
            XuatExcel = ""
        End Try
    End Function

End Module
End Namespace
