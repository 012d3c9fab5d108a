' Builds a priced quantity take-off for one floor plan and shows it in the Data123 grid. Rate
' tables are loaded and unit prices computed first. Then each section picks a fixed row index into
' DKL, sums a quantity in Vua, writes one priced header row and its detail rows, and reports the
' total through TaiFileDinhMuc.UpdateDM. Sections share khoiluong, khoiluongs, Vua and head, and
' each resets the last three before use. Wall B and L are scaled once at the start, and TinhXay is
' computed before the plaster loop that subtracts it. Finally the amount column is summed into the
' total text box.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Res = Autodesk.AutoCAD.Runtime

Partial Public Class frm_Tuong_Khoi_Luong
    Inherits Form

    ''' <summary>
    ''' Reads everything it needs from fls and writes back into it: wall B and L are multiplied by
    ''' 0.001 in place and outside-wall B is overwritten. Calling it twice on the same FloorSumary
    ''' therefore scales B and L a second time, since nothing restores them. Every DKL entry's
    ''' KhoiLuong is also reset, and UpdateDM is called once per section that runs.
    ''' </summary>
    Public Sub Lay_khoi_luong_MB1(fls As FloorSumary)
        ' Stores the summary on the form before any computation, so other members of the form can
        ' reach the same floor.
        Floor = fls 'tam
        Dim walls = fls.Walls

        ' khoiluong holds every output row. Its first row is this 11-column header: six priced
        ' columns followed by five breakdown columns (name, count, length, width, height). Every
        ' row added later keeps the same 11-cell shape so the grid columns line up.
        Dim khoiluong As New List(Of List(Of String))
        Dim head As New List(Of String)
        head.Add("Mã hiệu")
        head.Add("Nội dung công việc")
        head.Add("Đơn vị")
        head.Add("Khối lượng")
        head.Add("Đơn giá")
        head.Add("Thành tiền")

        head.Add("Tên")
        head.Add("Số lượng")
        head.Add("Dài")
        head.Add("Rộng")
        head.Add("Cao")
        khoiluong.Add(head)

        ' Load order matters: DMS is passed into the builder of DKL, and Calculate needs all three
        ' tables before the DonGia values are copied out below.
        DGT = TaiFileDinhMuc.TaiFileGiaThang()
        DMS = TaiFileDinhMuc.TaiFile(Nothing)
        DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
        ' Each rate is read with a string default and converted with Maths.CDouble, using a second
        ' argument of 0, before being handed to Calculate.
        Dim cpGT = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
        ' Fills the unit prices on DKL from the three tables and rates. It must run before the
        ' DonGia projection on the next line, because that projection copies the Double values as
        ' they are at that moment.
        TinhDonGia.Calculate(DKL, DMS, DGT, Maths.CDouble(cpGT, 0), Maths.CDouble(cpLN, 0), Maths.CDouble(cpVAT, 0))

        ' These four lists run parallel to DKL. The sections below index them with fixed positions
        ' (80, 81 to 83, 85, 86, 88, 90 to 92, 117, 137, 138), so DKL must hold at least 139
        ' entries or the indexing throws.
        Dim DonGia = DKL.Select(Function(x) x.DonGia).ToList
        Dim MaHieu = DKL.Select(Function(x) x.MaHieu).ToList
        Dim TenCongViec = DKL.Select(Function(x) x.TenCongViec).ToList
        Dim DonVi = DKL.Select(Function(x) x.DonVi).ToList


        Dim khoiluongs As New List(Of List(Of String))
        Dim Vua As Double = 0
        ' Zeroes KhoiLuong on every entry, so an entry that no section reaches this run stays at 0
        ' rather than keeping an earlier value.
        For Each item In DKL
            item.KhoiLuong = 0
        Next
        ' In s1 and s2, each # drops trailing zeros: 2.5 prints as "2.5" and 1.23456 as "1.235".
        Dim s3 As String = "0.00#"
        Dim s1 As String = "0.###"
        Dim s2 As String = "0.###"
        'Gach thi giu nguyen tuong

        For Each item In walls
            ' Scales each wall's B and L by 0.001 in place; for example, 3300 becomes 3.3. The
            ' later sections read the scaled values.
            item.B *= 0.001
            item.L *= 0.001
        Next
        ' Makes sure ThepSan is a list even when no earlier step created it.
        If ThepSan Is Nothing Then ThepSan = New List(Of CauKienInfor)

        'xay trat
        Dim i = 80
        ' Section for row 80, the wall volume. For each wall segment it adds length × height ×
        ' thickness, then subtracts the openings matched to that segment using the same thickness.
        head = New List(Of String)
        head.Add(MaHieu(i))
        head.Add(TenCongViec(i))
        head.Add(DonVi(i))
        khoiluongs = New List(Of List(Of String))
        Vua = 0

        For Each item In fls.Walls
            Dim first = True
            ' Only Wall-type items count as segments. All other item types in the same wall are
            ' candidates for deduction.
            Dim walls_item = item.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).ToList
            For Each st In walls_item
                ' Gives the matching lambda below a local copy of the loop variable to capture.
                Dim anonymous = st
                Dim head1 = New List(Of String)
                head1.Add("")
                ' Uses the bare wall name when the wall has one segment; otherwise it appends a
                ' 1-based position. For example, wall T1 with three segments gives T1.1, T1.2 and
                ' T1.3.
                head1.Add(If(walls_item.Count = 1, item.Name, item.Name & "." & (1 + walls_item.IndexOf(st))) & ": " & st.Rectangle.GetBxH & "*" & st.T & " = " & (st.Rectangle.Dai * st.Rectangle.Rong * st.T).ToString(s2))
                head1.Add("")
                head1.Add("")
                ' Example: Dai 4.0, Rong 3.0 and T 0.22 add 2.64 to the volume.
                Vua += st.Rectangle.Dai * st.Rectangle.Rong * st.T
                head1.Add("")
                head1.Add("")


                ' In the breakdown columns, length takes Dai, width takes the thickness T, and
                ' height takes Rong, with a count of 1.
                head1.Add(If(walls_item.Count = 1, item.Name, item.Name & "." & (1 + walls_item.IndexOf(st))))
                head1.Add("1")
                head1.Add(st.Rectangle.Dai.ToString(s1))
                head1.Add(st.T.ToString(s1))
                head1.Add(st.Rectangle.Rong.ToString(s1))

                khoiluongs.Add(head1)
                first = False
                ' A non-wall item counts as part of this segment when both its P01 and P02 lie
                ' within tolerance of the segment's own P01 and P02.
                Dim openings = item.Items.Where(Function(x) x.ItemSegmentType <> ItemSegmentType.Wall AndAlso anonymous.P01.Dist2d(x.P01) < tolerance AndAlso anonymous.P02.Dist2d(x.P02) < tolerance).ToList

                Dim items = openings
                ' Groups the matched openings by type. Columns are aggregated by size, while every
                ' other type is listed one row per item.
                For Each group_items_ItemSegmentType In items.GroupBy(Function(x) x.ItemSegmentType)
                    Dim type_items = group_items_ItemSegmentType.ToList

                    ' Columns are grouped by their P01 to P02 distance rounded to 2 decimals, so
                    ' equal-width columns share one row with a count. That key is multiplied by
                    ' 0.001 both in the text and in the subtraction.
                    If group_items_ItemSegmentType.Key = ItemSegmentType.Column Then
                        For Each Gr_item In group_items_ItemSegmentType.GroupBy(Function(x) Math.Round(x.P01.Dist2d(x.P02), 2))
                            head1 = New List(Of String)
                            head1.Add("")
                            head1.Add(ExportKLTuong.WhatType(group_items_ItemSegmentType.Key) & " " & Gr_item(0).Name & ": -" & Gr_item.Count & "*" & (0.001 * Gr_item.Key).ToString(s1) & "*" & st.Rectangle.Rong.ToString(s1) & "*" & st.T & " = " & (-Gr_item.Count * Gr_item.Key * st.Rectangle.Rong * st.T * 0.001).ToString(s2))
                            head1.Add("")
                            head1.Add("")
                            ' Example: two columns with key 220, Rong 3.0 and T 0.22 subtract 2 ×
                            ' 220 × 3.0 × 0.22 × 0.001 = 0.2904.
                            Vua -= Gr_item.Count * Gr_item.Key * st.Rectangle.Rong * st.T * 0.001
                            head1.Add("")
                            head1.Add("")
                            head1.Add(ExportKLTuong.WhatType(group_items_ItemSegmentType.Key) & " " & Gr_item(0).Name)
                            head1.Add("-" & Gr_item.Count)
                            head1.Add((0.001 * Gr_item.Key).ToString(s1))
                            head1.Add(st.T.ToString(s1))
                            head1.Add(st.Rectangle.Rong.ToString(s1))
                            khoiluongs.Add(head1)
                        Next
                    Else
                        For Each type_item In type_items
                            ' An opening without a Rectangle is neither listed nor subtracted.
                            If type_item.Rectangle Is Nothing Then Continue For
                            head1 = New List(Of String)
                            head1.Add("")
                            head1.Add(ExportKLTuong.WhatType(type_item.ItemSegmentType) & " " & type_item.Name & ": -" & type_item.Rectangle.GetBxH() & "*" & st.T & " = " & (-type_item.Rectangle.Dai * type_item.Rectangle.Rong * st.T).ToString(s2))
                            head1.Add("")
                            head1.Add("")
                            ' The opening's area is multiplied by the segment's thickness T, not
                            ' by any thickness of the opening itself.
                            Vua -= type_item.Rectangle.Dai * type_item.Rectangle.Rong * st.T
                            head1.Add("")
                            head1.Add("")
                            head1.Add(ExportKLTuong.WhatType(type_item.ItemSegmentType) & " " & type_item.Name)
                            head1.Add("-1")
                            head1.Add(type_item.Rectangle.Dai.ToString(s1))
                            head1.Add(st.T.ToString(s1))
                            head1.Add(type_item.Rectangle.Rong.ToString(s1))

                            khoiluongs.Add(head1)
                        Next
                    End If
                Next
            Next
        Next

        ' Completes the header row with the total to 2 decimals, the unit price and the amount.
        ' The "#,###" format prints an empty string for a value of 0.
        head.Add(Draws.ToStr(Vua, 2))
        head.Add(DonGia(i).ToString("#,###"))
        head.Add((DonGia(i) * Vua).ToString("#,###"))
        khoiluong.Add(head)
        khoiluong.AddRange(khoiluongs)
        ' Every detail row is reduced to the concatenation of its first six cells, dropping the
        ' five breakdown cells, and the list is passed to UpdateDM with the entry, the total and a
        ' section title.
        TaiFileDinhMuc.UpdateDM(DKL(i), Vua, "XÂY TRÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

        '------------------------TINH XÂY TRÁT CỬA DI
        'doors

        Dim doors As New List(Of ItemSegment)
        ' Flattens the items of every door into one list, so each outside wall can be tested
        ' against all of them.
        For Each item In fls.Doors
            doors.AddRange(item.Items.ToArray)
        Next
        Dim TinhXay As Double = 0

        ' Holds the door deduction for the current outside wall; it is set back to 0 for each wall
        ' before use.
        Dim Sua_tuong_ngoai = 0.0
        For Each tuong In fls.OutSides
            ' B is taken from the curve length scaled by 0.001, and H is scaled by 0.001 inside
            ' the product. Example: length 10000, H 3300 and Count 1 give an area of 10 × 3.3 =
            ' 33.
            tuong.B = tuong.Curve.Length * 0.001
            TinhXay += tuong.Count * 1 * tuong.B * tuong.H * 0.001
            If doors.Count > 0 Then
                ' A door belongs to this wall when the distances from its four rectangle corners
                ' to their closest points on the curve add up to less than 0.04. With extend set
                ' to False, the closest point stays on the curve itself. A single corner farther
                ' than 0.04 rules the door out.
                Dim items = doors.Where(Function(x) tuong.Curve.GetClosestPointTo(x.Rectangle.P01, False).Dist2d(x.Rectangle.P01) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P02, False).Dist2d(x.Rectangle.P02) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P03, False).Dist2d(x.Rectangle.P03) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P04, False).Dist2d(x.Rectangle.P04) < 0.01 + 0.01 + 0.01 + 0.01).ToList
                Sua_tuong_ngoai = 0
                If items.Any Then
                    Dim Sua_0 = Sua_tuong_ngoai
                    ' Because Sua_0 is 0, the result is minus the summed door area. Any door with
                    ' positive area makes it negative, so TinhXay drops by that area; for example,
                    ' 33 minus two 0.9 × 2.2 doors gives 29.04.
                    Sua_tuong_ngoai = Sua_0 - items.Sum(Function(x) x.Rectangle.Dai * x.Rectangle.Rong)
                    If Sua_tuong_ngoai < 0 Then
                        TinhXay += Sua_tuong_ngoai
                    End If
                End If
            End If
        Next

        ' Rows 81, 82 and 83 get identical quantities from the same geometry, and only their codes
        ' and prices differ. Each row counts both faces of every wall segment, minus openings,
        ' minus the net outside-wall area.
        For Each i1 In New List(Of Integer) From {81, 82, 83}
            head = New List(Of String)
            head.Add(MaHieu(i1))
            head.Add(TenCongViec(i1))
            head.Add(DonVi(i1))
            khoiluongs = New List(Of List(Of String))
            Vua = 0

            For Each item In fls.Walls
                Dim first = True
                '------------XÂY---------------------------
                Dim walls_item = item.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).ToList
                For Each st In walls_item
                    Dim head1 = New List(Of String)
                    head1.Add("")
                    ' Example: a 4.0 × 3.0 segment counted on both faces adds 24.
                    head1.Add(If(walls_item.Count = 1, item.Name, item.Name & "." & (1 + walls_item.IndexOf(st))) & ": 2.0*" & st.Rectangle.GetBxH & " = " & (st.Rectangle.Dai * st.Rectangle.Rong * 2).ToString(s2))
                    head1.Add("")
                    head1.Add("")
                    Vua += st.Rectangle.Dai * st.Rectangle.Rong * 2
                    head1.Add("")
                    head1.Add("")
                    head1.Add(If(walls_item.Count = 1, item.Name, item.Name & "." & (1 + walls_item.IndexOf(st))))
                    head1.Add("2.0")
                    head1.Add(st.Rectangle.Dai.ToString(s1))
                    head1.Add("")
                    head1.Add(st.Rectangle.Rong.ToString(s1))

                    khoiluongs.Add(head1)
                    first = False
                    ' Matching here differs from the volume section: an item qualifies when its
                    ' P02 lies within tolerance of the segment's P03. The filter tests only
                    ' position, not type.
                    Dim openings = item.Items.Where(Function(x) x.P02.Dist2d(st.P03) < tolerance).ToList

                    Dim items = openings
                    For Each group_items_ItemSegmentType In items.GroupBy(Function(x) x.ItemSegmentType)
                        Dim type_items = group_items_ItemSegmentType.ToList

                        If group_items_ItemSegmentType.Key = ItemSegmentType.Column Then
                            For Each Gr_item In group_items_ItemSegmentType.GroupBy(Function(x) Math.Round(x.P01.Dist2d(x.P02), 2))
                                head1 = New List(Of String)
                                head1.Add("")
                                ' The column height is capped at the segment height by Math.Min.
                                ' Example: key 300, Rong 3.0, H 3.5 and one column give 1 × 0.001
                                ' × 300 × 3.0 × 2 = 1.8.
                                head1.Add(ExportKLTuong.WhatType(group_items_ItemSegmentType.Key) & " " & Gr_item(0).Name & ": -" & Gr_item.Count & "*2.0*" & (0.001 * Gr_item.Key).ToString(s1) & "*" & Math.Min(st.Rectangle.Rong, Gr_item(0).H).ToString(s1) & " = " & (-Gr_item.Count * 0.001 * Gr_item.Key * Math.Min(st.Rectangle.Rong, Gr_item(0).H) * 2).ToString(s2))
                                head1.Add("")
                                head1.Add("")
                                Vua -= Gr_item.Count * 0.001 * Gr_item.Key * Math.Min(st.Rectangle.Rong, Gr_item(0).H) * 2
                                head1.Add("")
                                head1.Add("")
                                head1.Add(ExportKLTuong.WhatType(group_items_ItemSegmentType.Key) & " " & Gr_item(0).Name)
                                ' The count column shows the column count times 2, one for each
                                ' face.
                                head1.Add("-" & Gr_item.Count * 2.0)
                                head1.Add((0.001 * Gr_item.Key).ToString(s1))
                                head1.Add("")
                                head1.Add(Math.Min(st.Rectangle.Rong, Gr_item(0).H).ToString(s1))
                                khoiluongs.Add(head1)
                            Next
                        Else
                            For Each type_item In type_items
                                If type_item.Rectangle Is Nothing Then Continue For
                                head1 = New List(Of String)
                                head1.Add("")
                                head1.Add(ExportKLTuong.WhatType(type_item.ItemSegmentType) & " " & type_item.Name & ": -2.0*" & type_item.Rectangle.GetBxH() & " = " & (-type_item.Rectangle.Dai * type_item.Rectangle.Rong * 2).ToString(s2))
                                head1.Add("")
                                head1.Add("")
                                Vua -= type_item.Rectangle.Dai * type_item.Rectangle.Rong * 2
                                head1.Add("")
                                head1.Add("")
                                head1.Add(ExportKLTuong.WhatType(type_item.ItemSegmentType) & " " & type_item.Name)
                                head1.Add("-2.0")
                                head1.Add(type_item.Rectangle.Dai.ToString(s1))
                                head1.Add("")
                                head1.Add(type_item.Rectangle.Rong.ToString(s1))

                                khoiluongs.Add(head1)
                            Next
                        End If
                    Next
                Next
            Next
            ' Subtracted only when positive, and applied again for each of rows 81 to 83, because
            ' TinhXay is computed once before the loop.
            If TinhXay > 0 Then
                Dim head1 = New List(Of String)
                head1.Add("")
                head1.Add("Trừ tường ngoài: " & -TinhXay.ToString(s1) & " = -" & TinhXay.ToString(s2))
                head1.Add("")
                head1.Add("")
                Vua -= TinhXay
                head1.Add("")
                head1.Add("")
                head1.Add("Tường ngoài:")
                ' The count column carries the negated area, and the three size columns stay
                ' blank.
                head1.Add(-TinhXay.ToString(s1))
                head1.Add("")
                head1.Add("")
                head1.Add("")
                khoiluongs.Add(head1)
            End If

            ' Each of rows 81 to 83 writes its own header, details and UpdateDM call from the same
            ' Vua value.
            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i1).ToString("#,###"))
            head.Add((DonGia(i1) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "XÂY TRÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
        Next

        'Tuong ngoai

        If fls.OutSides.Count > 0 Then
            ' Section for row 137, the outside-wall area. Each outside wall contributes Count × B
            ' × H × 0.001, and the doors found on it by the corner-distance test are subtracted.
            Dim i2 = 137
            head = New List(Of String)
            head.Add(MaHieu(i2))
            head.Add(TenCongViec(i2))
            head.Add(DonVi(i2))
            khoiluongs = New List(Of List(Of String))
            Vua = 0

            For Each tuong In fls.OutSides
                Dim head1 = New List(Of String)
                head1.Add("")
                tuong.B = tuong.Curve.Length * 0.001
                head1.Add(tuong.Name & ": " & tuong.Count & "*" & (tuong.B.ToString(s1)) & "*" & (tuong.H * 0.001).ToString(s1) & " = " & (tuong.Count * tuong.B * tuong.H * 0.001).ToString(s2))
                head1.Add("")
                head1.Add("")
                ' The row is added to khoiluongs before its remaining cells are appended. Because
                ' the list holds a reference, the later Adds still appear in the stored row.
                khoiluongs.Add(head1)
                Vua += tuong.Count * 1 * tuong.B * tuong.H * 0.001
                head1.Add("")
                head1.Add("")
                head1.Add(tuong.Name)
                ' Count is appended to a List(Of String), so it is converted to text implicitly.
                head1.Add(tuong.Count)
                head1.Add(tuong.B.ToString(s1))
                head1.Add("")
                head1.Add((tuong.H * 0.001).ToString(s1))

                If doors.Count > 0 Then
                    Dim items = doors.Where(Function(x) tuong.Curve.GetClosestPointTo(x.Rectangle.P01, False).Dist2d(x.Rectangle.P01) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P02, False).Dist2d(x.Rectangle.P02) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P03, False).Dist2d(x.Rectangle.P03) +
                                                        tuong.Curve.GetClosestPointTo(x.Rectangle.P04, False).Dist2d(x.Rectangle.P04) < 0.01 + 0.01 + 0.01 + 0.01).ToList
                    ' Same door matching as in the TinhXay loop. When the deduction is negative, a
                    ' separate "Trừ cửa" row is added and Vua is lowered by it.
                    Sua_tuong_ngoai = 0
                    If items.Any Then
                        Dim Sua_0 = Sua_tuong_ngoai
                        Sua_tuong_ngoai = Sua_0 - items.Sum(Function(x) x.Rectangle.Dai * x.Rectangle.Rong)
                        If Sua_tuong_ngoai < 0 Then
                            head1 = New List(Of String)
                            head1.Add("")
                            tuong.B = tuong.Curve.Length * 0.001
                            head1.Add("Trừ cửa: " & Sua_tuong_ngoai.ToString(s1) & " = " & Sua_tuong_ngoai.ToString(s1))
                            head1.Add("")
                            head1.Add("")
                            Vua += Sua_tuong_ngoai
                            head1.Add("")
                            head1.Add("")
                            head1.Add("Trừ cửa:")
                            head1.Add(Sua_tuong_ngoai.ToString(s1))
                            head1.Add("")
                            head1.Add("")
                            head1.Add("")
                            khoiluongs.Add(head1)
                        End If
                    End If
                End If
            Next

            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i2).ToString("#,###"))
            head.Add((DonGia(i2) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i2), Vua, "XÂY TRÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
        End If

        '--cot-o-tuong

        If fls.Columns.Count > 0 OrElse fls.Doors.Count > 0 Then
            ' Section for row 138. It runs when there are columns or doors, and adds column
            ' perimeters times height plus the edge strips around doors and windows.
            Dim i1 = 138
            head = New List(Of String)
            head.Add(MaHieu(i1))
            head.Add(TenCongViec(i1))
            head.Add(DonVi(i1))
            khoiluongs = New List(Of List(Of String))
            Vua = 0

            For Each item In fls.Columns
                Dim head1 = New List(Of String)
                head1.Add("")
                head1.Add(item.Name & ": " & item.Count & "*2.0*" & "(" & (item.B * 0.001).ToString(s1) & "+" & (item.H * 0.001).ToString(s1) & ")*" & (item.Height * 0.001).ToString(s1) & " = " & (item.Count * 2.0 * (item.B + item.H) * item.Height * 0.000001).ToString(s2))
                head1.Add("")
                head1.Add("")
                ' Example: Count 1, B 220, H 300 and Height 3300 give 1 × 2 × 520 × 3300 ×
                ' 0.000001 = 3.432.
                Vua += item.Count * 2.0 * (item.B + item.H) * item.Height * 0.000001
                head1.Add("")
                head1.Add("")
                head1.Add(item.Name)
                head1.Add(2.0 * item.Count)
                head1.Add((item.B * 0.001).ToString(s1))
                head1.Add((item.H * 0.001).ToString(s1))
                head1.Add((item.Height * 0.001).ToString(s1))

                khoiluongs.Add(head1)
            Next
            If fls.Doors.Count > 0 Then
                Dim j2 = 1
                For Each item In fls.Doors
                    Dim head1 = New List(Of String)
                    head1.Add("")
                    head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " Cạnh " & item.Name & ": " & item.Count & "*(" & If(item.ItemSegmentType = ItemSegmentType.Window, "(" & (item.Rectangle.Dai.ToString(s1) & "*2 + 2 *" & item.Rectangle.Rong.ToString(s1)) & ") * " & (item.T * 0.001).ToString(s1), "(2*" & item.Rectangle.Dai.ToString(s1) & " + " & item.Rectangle.Rong.ToString(s1) & ") *" & (item.T * 0.001).ToString(s1)) & ") = " & (item.Count * If(item.ItemSegmentType = ItemSegmentType.Window, ((item.Rectangle.Dai.ToString(s1) * 2 + 2 * item.Rectangle.Rong.ToString(s1)) * item.T), ((2 * item.Rectangle.Dai.ToString(s1) + item.Rectangle.Rong.ToString(s1)) * item.T.ToString(s1))) * 0.001).ToString(s1))
                    head1.Add("")
                    head1.Add("")
                    ' Windows take all four edges (2 × Dai + 2 × Rong), while other types take 2 ×
                    ' Dai + Rong; the result is multiplied by T × 0.001. Example: a door with Dai
                    ' 2.2, Rong 0.9 and T 220 gives (4.4 + 0.9) × 220 × 0.001 = 1.166.
                    Vua += item.Count * If(item.ItemSegmentType = ItemSegmentType.Window, ((item.Rectangle.Dai * 2 + 2 * item.Rectangle.Rong) * item.T), ((2 * item.Rectangle.Dai + item.Rectangle.Rong) * item.T)) * 0.001
                    head1.Add("")
                    head1.Add("")
                    head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " Cạnh " & item.Name)
                    head1.Add(item.Count)
                    head1.Add(item.Rectangle.Dai.ToString(s1))
                    head1.Add((item.T * 0.001).ToString(s1))
                    head1.Add(item.Rectangle.Rong.ToString(s1))

                    khoiluongs.Add(head1)
                    j2 += 1
                Next
            End If
            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i1).ToString("#,###"))
            head.Add((DonGia(i1) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "XÂY TRÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            '----------cua-------------------------
        End If
        If fls.Doors.Count > 0 Then
            ' Section for row 117, the door and window area: Count × Dai × Rong per item. For
            ' example, two items of 0.9 × 2.2 give 3.96.
            Dim i1 = 117
            head = New List(Of String)
            head.Add(MaHieu(i1))
            head.Add(TenCongViec(i1))
            head.Add(DonVi(i1))
            khoiluongs = New List(Of List(Of String))
            Vua = 0
            Dim j2 = 1

            For Each item In fls.Doors
                Dim head1 = New List(Of String)
                head1.Add("")
                head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " " & item.Name & ": " & item.Count & "*(" & item.Rectangle.GetBxH() & ") = " & (item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)).ToString(s2))
                head1.Add("")
                head1.Add("")
                Vua += item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)
                head1.Add("")
                head1.Add("")
                head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " " & item.Name)
                head1.Add(item.Count)
                head1.Add(item.Rectangle.Dai.ToString(s1))
                head1.Add("")
                head1.Add(item.Rectangle.Rong.ToString(s1))

                khoiluongs.Add(head1)
                j2 += 1
            Next
            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i1).ToString("#,###"))
            head.Add((DonGia(i1) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "PHẦN NỘI THẤT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            '-----------------------------------------
        End If

        '-----Tran--------------------------------
        If fls.Ceilings.Count > 0 Then
            ' The same ceiling area total is posted to each of rows 88, 90, 91 and 92.
            For Each i1 In {88, 90, 91, 92}
                head = New List(Of String)
                head.Add(MaHieu(i1))
                head.Add(TenCongViec(i1))
                head.Add(DonVi(i1))
                khoiluongs = New List(Of List(Of String))
                Vua = 0
                Dim j2 = 1

                For Each item In fls.Ceilings
                    Dim head1 = New List(Of String)
                    head1.Add("")
                    ' A ceiling with a Rectangle uses Dai × Rong. Otherwise it uses the curve's
                    ' area scaled by 0.000001, so an area of 12,000,000 gives 12.
                    If item.Rectangle IsNot Nothing Then
                        head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Ceiling) & " " & item.Name & ": " & item.Count & "*(" & item.Rectangle.GetBxH() & ") = " & (item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)).ToString(s2))
                    Else
                        head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Ceiling) & " " & item.Name & ": " & item.Count & "*" & (item.Curve.Area * 0.000001).ToString(s2) & " = " & (item.Count * item.Curve.Area * 0.000001).ToString(s2))
                    End If

                    head1.Add("")
                    head1.Add("")
                    ' The breakdown layout follows the same choice: rectangles fill the length and
                    ' width columns, while curve ceilings put the whole area into the count
                    ' column.
                    If item.Rectangle IsNot Nothing Then
                        Vua += item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)
                        head1.Add("")
                        head1.Add("")
                        head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Ceiling) & " " & item.Name)
                        head1.Add(item.Count)
                        head1.Add(item.Rectangle.Dai.ToString(s1))
                        head1.Add(item.Rectangle.Rong.ToString(s1))
                        head1.Add("")
                    Else
                        Vua += item.Count * item.Curve.Area * 0.000001
                        head1.Add("")
                        head1.Add("")
                        head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Ceiling) & " " & item.Name)
                        head1.Add(item.Count * item.Curve.Area * 0.000001)
                        head1.Add("")
                        head1.Add("")
                        head1.Add("")
                    End If
                    khoiluongs.Add(head1)
                    j2 += 1
                Next
                head.Add(Draws.ToStr(Vua, 2))
                head.Add(DonGia(i1).ToString("#,###"))
                head.Add((DonGia(i1) * Vua).ToString("#,###"))
                khoiluong.Add(head)
                khoiluong.AddRange(khoiluongs)
                TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "PHẦN NỘI THẤT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            Next
        End If
        '-----Tran--------------------------------
        '------------------------------------------------------------------------------------------------
        '-------------------------------------- TINH ỐP LÁT--------------------------------------------
        '------------------------------------------------------------------------------------------------
        If fls.Floors.Count > 0 Then
            'Tinh lát nền
            'Ngói ốp lát giữ nguyên nên không cần nhân đôi
            Dim i1 = 86
            ' Section for row 86, floor tiling. isRectangle chooses between the rectangle's Dai ×
            ' Rong and the Region area scaled by 0.000001.
            head = New List(Of String)
            head.Add(MaHieu(i1))
            head.Add(TenCongViec(i1))
            head.Add(DonVi(i1))
            khoiluongs = New List(Of List(Of String))
            Vua = 0
            Dim j2 = 1

            For Each item In fls.Floors
                Dim head1 = New List(Of String)
                head1.Add("")
                If item.isRectangle Then
                    head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Floor) & " " & item.Name & ": " & item.Count & "*(" & item.Rectangle.GetBxH() & ") = " & (item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)).ToString(s2))
                Else
                    head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Floor) & " " & item.Name & ": " & item.Count & "*" & (item.Region.Area * 0.000001).ToString(s2) & " = " & (item.Count * item.Region.Area * 0.000001).ToString(s2))
                End If

                head1.Add("")
                head1.Add("")
                If item.isRectangle Then
                    Vua += item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)
                    head1.Add("")
                    head1.Add("")
                    head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Floor) & " " & item.Name)
                    head1.Add(item.Count)
                    head1.Add(item.Rectangle.Dai.ToString(s1))
                    head1.Add(item.Rectangle.Rong.ToString(s1))
                    head1.Add("")
                Else
                    Vua += item.Count * item.Region.Area * 0.000001
                    head1.Add("")
                    head1.Add("")
                    head1.Add(ExportKLTuong.WhatType(ItemSegmentType.Floor) & " " & item.Name)
                    head1.Add(item.Count * item.Region.Area * 0.000001)
                    head1.Add("")
                    head1.Add("")
                    head1.Add("")
                End If
                khoiluongs.Add(head1)
                j2 += 1
            Next
            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i1).ToString("#,###"))
            head.Add((DonGia(i1) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "PHẦN ỐP LÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
        End If

        '''--layer----
        If fls.Layers.Count > 0 Then
            Dim i1 = 85
            ' Section for row 85, layer items: Count × Dai × Rong each. There is no null check
            ' here, so every layer item needs a Rectangle.
            head = New List(Of String)
            head.Add(MaHieu(i1))
            head.Add(TenCongViec(i1))
            head.Add(DonVi(i1))
            khoiluongs = New List(Of List(Of String))
            Vua = 0
            Dim j2 = 1

            For Each item In fls.Layers
                Dim head1 = New List(Of String)
                head1.Add("")
                head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " " & item.Name & ": " & item.Count & "*(" & item.Rectangle.GetBxH() & ") = " & (item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)).ToString(s2))
                head1.Add("")
                head1.Add("")
                Vua += item.Count * (item.Rectangle.Dai * item.Rectangle.Rong)
                head1.Add("")
                head1.Add("")
                head1.Add(ExportKLTuong.WhatType(item.ItemSegmentType) & " " & item.Name)
                head1.Add(item.Count)
                head1.Add(item.Rectangle.Dai.ToString(s1))
                head1.Add("")
                head1.Add(item.Rectangle.Rong.ToString(s1))

                khoiluongs.Add(head1)
                j2 += 1
            Next
            head.Add(Draws.ToStr(Vua, 2))
            head.Add(DonGia(i1).ToString("#,###"))
            head.Add((DonGia(i1) * Vua).ToString("#,###"))
            khoiluong.Add(head)
            khoiluong.AddRange(khoiluongs)
            TaiFileDinhMuc.UpdateDM(DKL(i1), Vua, "PHẦN ỐP LÁT", khoiluongs.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
        End If


        '--show
        Dim data11 = 0.0
        ' Adds up column 5 over every row except the header. Detail rows hold "" there, so only
        ' section headers contribute. A zero amount also formats as "" and is skipped. Non-empty
        ' cells are converted from their "#,###" text to Double implicitly.
        For Each item In khoiluong.Skip(1)
            If item.Count >= 6 AndAlso item(5) <> "" Then data11 += item(5)
        Next
        txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần tường là: " & data11.ToString("#,###") & " VNĐ"
        '-------


        If khoiluong.Count > 1 Then
            ' Row 80's header is always added, so khoiluong has at least two rows here and the
            ' grid is always cleared and refilled.
            Data123.Rows.Clear()
            For Each item In khoiluong
                ' Each row goes in as an array of its cells, and the first row added is the text
                ' header.
                Data123.Rows.Add(item.ToArray)
            Next
        End If
    End Sub
End Class
