' Collects wall, opening, column, beam, lintel, ceiling, floor and slab geometry from an AutoCAD
' selection and turns it into a priced bill-of-quantities grid. TKL_Tuong_VALLAVAN asks for a
' floor name, scans the picked objects into a FloorSumary, appends it to DsTang and then calls
' TinhKhoiLuong. TinhKhoiLuong reloads the norm and price tables and rebuilds the whole grid from
' every stored floor. Each priced item is a header row followed by twelve-column detail rows, and
' its total is also handed to DuToan.TaiFileDinhMuc.UpdateDM for the matching DKL entry. Floors
' accumulate across calls, so each scan reports all earlier floors again.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.Mat_Bang_Dam.Curves
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

''' <summary>
''' Holds the floors scanned so far and the tables used to price them. State lives as long as the
''' instance, so a caller that keeps one instance gets cumulative reports.
''' </summary>
Public Class TKL_Tuong
    'tách ra tầng và btct
    Dim DMS As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Priced work items read by fixed positions (57, 64, 80, 142 and others). The loaded list must
    ''' reach index 142, or the out-of-range exception is caught and shown by TinhKhoiLuong. Public,
    ''' so callers can read the items after a run.
    ''' </summary>
    Public DKL As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Price table from TaiFileGiaThang, refreshed on every run and used only as input to
    ''' TinhDonGia.Calculate.
    ''' </summary>
    Dim DGT As New List(Of DuToan.DinhMuc)

    ' Lưu từng tầng một
    Dim DsTang As New List(Of TangTuongInfo)

    ''' <summary>
    ''' One scanned floor: the name typed by the user, the FloorSumary returned by the scan, and
    ''' whether its wall items have been scaled yet.
    ''' </summary>
    Private Class TangTuongInfo
        Public TenTang As String
        Public Floor As FloorSumary
        ''' <summary>
        ''' False when the floor is added; TinhKhoiLuong sets it after its first pass over the
        ''' floor, so later recalculations leave the already scaled B and L values alone.
        ''' </summary>
        Public DaDoiDonVi As Boolean
    End Class

    ''' <summary>
    ''' Entry point from the quantity window; adds one floor, then refreshes the grid and the total
    ''' text box. Both controls are passed straight through to TinhKhoiLuong.
    ''' </summary>
    Public Sub TKL_Tuong_VALLAVAN(dtg_Tong_KL As System.Windows.Controls.DataGrid, txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox)
        ' Hỏi tên tầng
        Dim nameFloor As String = InputBox("Nhập tên tầng (VD: Tầng 1, Tầng 2, ...):", "Quét Tường", "Tầng " & (DsTang.Count + 1).ToString)
        ' InputBox returns an empty string on cancel, so cancelling and typing only spaces both
        ' end the command without storing anything.
        If String.IsNullOrWhiteSpace(nameFloor) Then Return

        Dim ed As Editor = Curs.Editor
        ' The filter pairs DXF group code 0 with a wildcard list of entity names, limiting the
        ' pick to dimension-like, line-like and INSERT entities. An empty selection exits quietly.
        Dim ssCpy As List(Of ObjectId) = Mat_Bang_Dam.EDs.Select(ed, {0, "*dim*,*line,INSERT"})
        If ssCpy.Count = 0 Then Return

        Dim FloorMat As FloorSumary
        ' The scan reads the drawing while the call comes from a WPF window, so the document is
        ' locked for its duration. The lock is released before any grid work starts.
        Using Curs.Document.LockDocument
            ' The second argument is False; the returned summary carries the Walls, Doors,
            ' Columns, OutSides, LanhTos, Ceilings, Floors, FBeams and Sans lists read below.
            FloorMat = Mat_Bang_Tuong.TinhKLTuongExts.TongHopKLTuong(ssCpy, False)
        End Using

        ' A null or empty result leaves DsTang unchanged, so a scan that finds nothing does not
        ' use up a floor number.
        If FloorMat Is Nothing OrElse FloorMat.Count = 0 Then
            System.Windows.MessageBox.Show("Không tìm thấy đối tượng tường nào.", "Thông báo")
            Return
        End If

        ' Stored before the recalculation so TinhKhoiLuong sees the new floor together with all
        ' earlier ones; DaDoiDonVi starts False.
        DsTang.Add(New TangTuongInfo With {.TenTang = nameFloor, .Floor = FloorMat})
        ' Rebuilds the entire output, not only the rows for the new floor.
        TinhKhoiLuong(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)
    End Sub

    ''' <summary>
    ''' Rebuilds the table from scratch. It loads and prices the tables and zeroes the quantities.
    ''' For each stored floor it then emits a priced header row per work item, followed by its
    ''' detail rows. Last it fills the total text and the grid. Any exception is reported to the
    ''' user instead of propagating.
    ''' </summary>
    Private Sub TinhKhoiLuong(dtg_Tong_KL As System.Windows.Controls.DataGrid, txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox)
        Try
            Dim OutData As New List(Of List(Of String))
            ' Header row. Every detail row below is built with these twelve columns: the
            ' description sits in the third, and the last five hold name, count, length, width and
            ' height.
            Dim ItemNew As New List(Of String) From {"STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng", "Đơn giá", "Thành tiền", "Tên", "Số lượng", "Dài", "Rộng", "Cao"}
            OutData.Add(ItemNew)
            ' Running item number across all floors, advanced once per emitted header row.
            Dim idx As Integer = 1

            ' All three tables are reloaded on each run, so file edits made between scans appear
            ' in the next recalculation.
            DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

            ' Three settings named cpGT, cpLN and cpVAT, with defaults 10.9, 12.0 and 8.0. Each is
            ' converted with CDouble and a second argument of 0, then passed with the tables to
            ' TinhDonGia.Calculate.
            Dim cpGT As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")

            ' Runs before the snapshots below, so gSPrice holds the DonGia values DKL has after
            ' this call.
            DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, CDouble(cpGT, 0), CDouble(cpLN, 0), CDouble(cpVAT, 0))

            ' Parallel snapshots of price, code, name and unit, indexed like DKL; each priced
            ' block reads all four with one index pX.
            Dim gSPrice = DKL.Select(Function(x) x.DonGia).ToList
            Dim gIDSAP = DKL.Select(Function(x) x.MaHieu).ToList
            Dim gTen = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim gDonVi = DKL.Select(Function(x) x.DonVi).ToList

            ' Quantities are zeroed before the floor loop, so each run's UpdateDM calls start from
            ' zero regardless of earlier runs.
            For Each it As DuToan.DinhMuc In DKL
                it.KhoiLuong = 0
            Next

            Dim kformat, dformat, mformat As String
            ' dformat and mformat both print at most two decimals: 3.456 becomes "3.46" and 2.0
            ' becomes "2".
            kformat = "0.00#" : dformat = "0.##" : mformat = "0.##"

            ' Xử lý từng tầng
            For Each TangData In DsTang
                ' tenTang with a trailing dot prefixes every detail label, e.g. "Tầng 1." followed
                ' by the wall name.
                Dim FloorMat = TangData.Floor
                Dim tenTang = TangData.TenTang & "."

                For Each t In FloorMat.Walls
                    If t.Items IsNot Nothing Then
                        For Each w In t.Items
                            ' B and L are converted from millimetres to metres in place on the
                            ' stored FloorSumary objects. Every run reprocesses all floors in
                            ' DsTang, so DaDoiDonVi keeps a second pass from scaling them
                            ' again: 220 becomes 0.22, and 0.22 is then left as it is. Values of 1
                            ' or less are taken to be metres already.
                            If Not TangData.DaDoiDonVi Then
                                If w.B > 1 Then w.B *= 0.001
                                If w.L > 1 Then w.L *= 0.001
                            End If
                        Next
                    End If
                Next
                ' Set after the whole scaling loop of this floor, so the next recalculation skips
                ' scaling for it entirely.
                TangData.DaDoiDonVi = True

                Dim SelectedDoors As New List(Of ItemSegment)
                ' Flattens the items of every door group. The list is used for the thickness
                ' adjustment, the outside-line deductions and lintel matching.
                Dim selectedDoorWindow As New List(Of ItemSegment)
                For Each window In FloorMat.Doors
                    selectedDoorWindow.AddRange(window.Items.ToArray)
                Next

                ' Opening thickness is brought to millimetres: 0 becomes 110, 0.2 becomes 200, and
                ' 220 stays 220. T later sets the 1.2*T and T tolerances for matching openings to
                ' outside lines and lintels.
                For Each d In selectedDoorWindow
                    If d.T < 0.00001 Then d.T = 110
                    If d.T < 1 Then d.T *= 1000
                Next

                ' Detail rows for thin and for thick wall segments; each segment goes to one of
                ' them by its thickness.
                Dim isMet2 As New List(Of List(Of String))
                Dim isMet3 As New List(Of List(Of String))

                Dim vung1 As Double = 0 'tuong khong ngoai
                Dim vung3 As Double = 0 'tuong ngoai

                ' First pass over the walls: masonry volume per wall segment, minus the columns
                ' and other openings lying on it.
                For Each t In FloorMat.Walls
                    ' Only Wall-type segments are measured; the other items of the same wall serve
                    ' as deductions below.
                    Dim ddFloor = t.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).ToList

                    For Each d As ItemSegment In ddFloor
                        ' Threshold 0.11 on T: a segment with T 0.11 goes to isMet2 and vung1, and
                        ' one with T 0.22 goes to isMet3 and vung3.
                        Dim is02 As Boolean = d.T <= 0.11
                        Dim isMet As List(Of List(Of String)) = If(is02, isMet2, isMet3)

                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")

                        ' The label numbers segments only when a wall has several, e.g. W1 alone
                        ' versus W1.1 and W1.2. The volume shown is Dai*Rong*T from the segment
                        ' rectangle.
                        met.Add($"{tenTang}{If(ddFloor.Count = 1, t.Name, t.Name & "." & 1 + ddFloor.IndexOf(d))}: {d.Rectangle.GetBxH}*{d.T} = {(d.Rectangle.Dai * d.Rectangle.Rong * d.T).ToString(mformat)}")
                        met.Add("") : met.Add("")

                        ' Same product as in the label but unrounded, so the total can differ
                        ' slightly from the sum of the printed values.
                        Dim dtx As Double = d.Rectangle.Dai * d.Rectangle.Rong * d.T
                        If is02 Then vung1 += dtx Else vung3 += dtx

                        met.Add("") : met.Add("")
                        met.Add($"{tenTang}{If(ddFloor.Count = 1, t.Name, t.Name & "." & 1 + ddFloor.IndexOf(d))}")
                        ' The count is always 1 for a wall segment. The length, width and height
                        ' columns receive Dai, T and Rong in that order.
                        met.Add("1")
                        met.Add(d.Rectangle.Dai.ToString(dformat))
                        met.Add(d.T.ToString(dformat))
                        met.Add(d.Rectangle.Rong.ToString(dformat))
                        isMet.Add(met)

                        SelectedDoors.AddRange(t.Items)
                        ' Deduction candidates are items of the same wall with a non-zero type
                        ' whose midpoint InsideP accepts against this segment's P01–P02, with 1 as
                        ' the tolerance argument.
                        Dim remDdW As List(Of ItemSegment) = t.Items.Where(Function(x) x.ItemSegmentType <> 0 AndAlso InsertSteelBlocks.InsideP(mdl_ve.MidPointTo(x.P01, x.P02, 0.5), d.P01, d.P02, 1)).ToList
                        ' Openings are grouped by type. Columns are further grouped by rounded
                        ' P01–P02 length, so equal columns share one row: two columns of length
                        ' 220 deduct 2*0.22*Rong*T.
                        For Each rdww In remDdW.GroupBy(Function(x) x.ItemSegmentType)
                            If rdww.Key = ItemSegmentType.Column Then
                                For Each gi In rdww.GroupBy(Function(x) Math.Round(x.P01.Dist2d(x.P02), 2))
                                    met = New List(Of String)
                                    met.Add("") : met.Add("")
                                    ' Column length is scaled by 0.001 here, while Rong and T
                                    ' enter as they are.
                                    met.Add($"{ExportKLTuong.WhatType(rdww.Key)} {gi(0).Name}: -{gi.Count}*{(0.001 * gi.Key).ToString(dformat)}*{d.Rectangle.Rong.ToString(dformat)}*{d.T} = {(-gi.Count * gi.Key * d.Rectangle.Rong * d.T * 0.001).ToString(mformat)}")
                                    met.Add("") : met.Add("")
                                    Dim dtx2 As Double = -gi.Count * gi.Key * d.Rectangle.Rong * d.T * 0.001
                                    ' The deduction lands in the same thin or thick total as the
                                    ' segment it lies on.
                                    If is02 Then vung1 += dtx2 Else vung3 += dtx2
                                    met.Add("") : met.Add("")
                                    met.Add($"{ExportKLTuong.WhatType(rdww.Key)} {gi(0).Name}")
                                    met.Add($"-{gi.Count}")
                                    met.Add((0.001 * gi.Key).ToString(dformat))
                                    met.Add($"{d.T.ToString(dformat)}")
                                    met.Add($"{d.Rectangle.Rong.ToString(dformat)}")
                                    isMet.Add(met)
                                Next
                            Else
                                ' Every other opening type gets one deduction row per item, using
                                ' its own rectangle and the wall's thickness. Items without a
                                ' rectangle are skipped.
                                For Each rdw In rdww
                                    If rdw.Rectangle IsNot Nothing Then
                                        met = New List(Of String)
                                        met.Add("") : met.Add("")
                                        met.Add($"{ExportKLTuong.WhatType(rdw.ItemSegmentType)} {rdw.Name}: -{rdw.Rectangle.GetBxH}*{d.T} = {(-rdw.Rectangle.Dai * rdw.Rectangle.Rong * d.T).ToString(mformat)}")
                                        met.Add("") : met.Add("")

                                        ' Negative product, so vung1 or vung3 shrinks by the
                                        ' opening volume, e.g. a 1 by 2.2 door in a 0.22 wall
                                        ' removes 0.484.
                                        Dim dtx2 As Double = -rdw.Rectangle.Dai * rdw.Rectangle.Rong * d.T
                                        If is02 Then vung1 += dtx2 Else vung3 += dtx2
                                        met.Add("") : met.Add("")
                                        met.Add($"{ExportKLTuong.WhatType(rdw.ItemSegmentType)} {rdw.Name}")
                                        met.Add($"-1")
                                        met.Add($"{rdw.Rectangle.Dai.ToString(dformat)}")
                                        met.Add($"{d.T.ToString(dformat)}")
                                        met.Add($"{rdw.Rectangle.Rong.ToString(dformat)}")
                                        isMet.Add(met)
                                    End If
                                Next
                            End If
                        Next
                    Next
                Next

                ' Lintel volume for this floor, summed over LanhTos and later removed from the
                ' thick-wall total only.
                Dim vungLT As Double = 0 'vung 4
                If FloorMat.LanhTos.Count > 0 Then
                    For Each ltx In FloorMat.LanhTos
                        ' The rectangle is rebuilt from the curve and stored back on the item, as
                        ' the later lintel blocks also do.
                        ltx.Rectangle = New Mat_Bang_Dam.Rectangle(ltx.Curve)
                        Dim txDai As String = ltx.Rectangle.Dai.ToString(mformat)
                        Dim txRong As String = ltx.Rectangle.Rong.ToString(mformat)
                        ' H is in millimetres and is converted to metres.
                        Dim txCao As String = (ltx.ItemSegment.H * 0.001).ToString(mformat)

                        ' The three strings are converted back by implicit conversion, so each
                        ' dimension is rounded to two decimals before multiplying; a Dai of 1.234
                        ' enters as 1.23.
                        vungLT += ltx.Count * txDai * txCao * txRong
                    Next
                End If

                ' Applied only when the floor has at least one thick-wall row; with only thin
                ' walls the lintel volume is not subtracted anywhere.
                If vungLT > 0 AndAlso isMet3.Count > 0 Then
                    Dim met As New List(Of String)
                    met.Add("") : met.Add("")
                    ' Unary minus on the formatted string yields a number, so a volume of 0.5
                    ' prints as "-0.5 = -0.5".
                    met.Add($"Trừ bê tông lanh tô: {-(vungLT.ToString(dformat))} = -{vungLT.ToString(mformat)}")
                    met.Add("") : met.Add("")
                    Dim dtx3 As Double = -vungLT
                    vung3 += dtx3

                    met.Add("") : met.Add("")
                    ' The name column carries "Lanh tô:" and the count column the negative volume;
                    ' the dimension columns stay blank.
                    met.Add($"Lanh tô:")
                    met.Add($"{-(vungLT.ToString(dformat))}")
                    met.Add("") : met.Add("") : met.Add("")
                    isMet3.Add(met)
                End If

                ' Thin-wall block: header row with total vung1 and the price, code, name and unit
                ' at index 142, followed by its detail rows. Skipped when the floor has no thin
                ' segment.
                If isMet2.Count > 0 Then 'tuong khong ngoai
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(142))
                    ItemNew.Add(gTen(142))
                    ItemNew.Add(gDonVi(142))
                    ' Draws.ToStr formats the total with 2 as its second argument, while the
                    ' amount column multiplies the unrounded total by the price.
                    ItemNew.Add(Draws.ToStr(vung1, 2))
                    ItemNew.Add(gSPrice(142).ToString("#,###"))
                    ItemNew.Add((gSPrice(142) * vung1).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(isMet2)

                    ' Each detail row is joined over all but its last five columns, which leaves
                    ' just the description because the other leading columns are empty. The
                    ' section label "XÂY TRÁT" is passed along.
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(142), vung1, "XÂY TRÁT", isMet2.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                    idx += 1
                End If

                ' Thick-wall block, same layout with index 80, vung3 and isMet3, including any
                ' lintel deduction row.
                If isMet3.Count > 0 Then 'tuong ngoai
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(80))
                    ItemNew.Add(gTen(80))
                    ItemNew.Add(gDonVi(80))
                    ItemNew.Add(Draws.ToStr(vung3, 2))
                    ItemNew.Add(gSPrice(80).ToString("#,###"))
                    ItemNew.Add((gSPrice(80) * vung3).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(isMet3)

                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(80), vung3, "XÂY TRÁT", isMet3.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                    idx += 1
                End If

                ' tru03 accumulates the outside-line areas minus the openings that lie along them;
                ' tru0304 holds the opening sum for one outside group.
                Dim tru03 As Double = 0
                Dim tru0304 As Double = 0

                '-----------------------vung 3
                For Each winDoorFl In FloorMat.OutSides
                    ' B is recomputed from the curve length and stored back scaled by 0.001; H
                    ' still needs the extra 0.001. Length 5000, H 3000 and Count 1 give 5*3 = 15.
                    winDoorFl.B = Curves.Length(winDoorFl.Curve) * 0.001
                    tru03 += winDoorFl.Count * 1 * winDoorFl.B * winDoorFl.H * 0.001
                    If selectedDoorWindow.Count > 0 Then
                        ' An opening belongs to this group when both of its endpoints lie within
                        ' 1.2 times its thickness of some item curve: with T 200 the limit is 240.
                        Dim dwInWall As List(Of ItemSegment) = selectedDoorWindow.Where(Function(x) winDoorFl.Items.Any(Function(ws1) TimGiaoCat.MinDist(x.P01, ws1.Curve, False) < 1.2 * x.T AndAlso TimGiaoCat.MinDist(x.P02, ws1.Curve, False) < 1.2 * x.T)).ToList
                        tru0304 = 0

                        If dwInWall.Any Then
                            ' Sum of the matched opening areas, negated. It is applied only when
                            ' below zero, so an empty or zero-area match changes nothing.
                            tru0304 -= dwInWall.Sum(Function(x) x.Rectangle.Dai * x.Rectangle.Rong)
                            If tru0304 < 0 Then tru03 += tru0304
                        End If
                    End If
                Next

                ' Three priced items receive the same wall-face area. Each is rebuilt from scratch
                ' with its own index and header row.
                For Each pX In {81, 82, 83}
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0

                    ' idx advances before the detail rows are built; the header row already holds
                    ' the previous value.
                    idx += 1 '---------
                    For Each t In FloorMat.Walls
                        Dim ddFloor = t.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).ToList
                        For Each d In ddFloor
                            Dim met As New List(Of String)
                            met.Add("") : met.Add("")

                            met.Add($"{tenTang}{If(ddFloor.Count = 1, t.Name, t.Name & "." & 1 + ddFloor.IndexOf(d))}: " &
                                  $"2.0*{d.Rectangle.GetBxH} = {(d.Rectangle.Dai * d.Rectangle.Rong * 2).ToString(mformat)}")
                            met.Add("") : met.Add("")

                            ' Both faces of each wall segment count: a segment 4 long and 3 high
                            ' adds 2*4*3 = 24.
                            vmat += d.Rectangle.Dai * d.Rectangle.Rong * 2

                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{If(ddFloor.Count = 1, t.Name, t.Name & "." & 1 + ddFloor.IndexOf(d))}")
                            met.Add($"2.0")
                            met.Add($"{d.Rectangle.Dai.ToString(dformat)}")
                            met.Add($"")
                            met.Add($"{d.Rectangle.Rong.ToString(dformat)}")
                            listMat.Add(met)

                            ' Same candidate selection as in the volume pass, now deducted on both
                            ' faces.
                            Dim remDdW As List(Of ItemSegment) = t.Items.Where(Function(x) x.ItemSegmentType <> 0 AndAlso InsertSteelBlocks.InsideP(mdl_ve.MidPointTo(x.P01, x.P02, 0.5), d.P01, d.P02, 1)).ToList
                            For Each rdww In remDdW.GroupBy(Function(x) x.ItemSegmentType)
                                If rdww.Key = ItemSegmentType.Column Then
                                    For Each gi In rdww.GroupBy(Function(x) Math.Round(x.P01.Dist2d(x.P02), 2))
                                        met = New List(Of String)
                                        met.Add("") : met.Add("")
                                        ' Each column face uses the lower of the segment's Rong
                                        ' and the column's H. With Rong 3.3 and H 3, one column of
                                        ' length 220 removes 2*0.22*3 = 1.32.
                                        met.Add($"{ExportKLTuong.WhatType(rdww.Key)} {gi(0).Name}: -{gi.Count}*2.0*{(0.001 * gi.Key).ToString(dformat)}*{Math.Min(d.Rectangle.Rong, gi(0).H).ToString(dformat)} = {(-gi.Count * 0.001 * gi.Key * Math.Min(d.Rectangle.Rong, gi(0).H) * 2).ToString(mformat)}")
                                        met.Add("") : met.Add("")
                                        vmat += -gi.Count * 0.001 * gi.Key * Math.Min(d.Rectangle.Rong, gi(0).H) * 2
                                        met.Add("") : met.Add("")
                                        met.Add($"{ExportKLTuong.WhatType(rdww.Key)} {gi(0).Name}")
                                        ' The count column shows faces, i.e. twice the number of
                                        ' columns.
                                        met.Add($"-{gi.Count * 2}")
                                        met.Add((0.001 * gi.Key).ToString(dformat))
                                        met.Add($"")
                                        met.Add(Math.Min(d.Rectangle.Rong, gi(0).H).ToString(dformat))
                                        listMat.Add(met)
                                    Next
                                Else
                                    For Each rdw In rdww
                                        If rdw.Rectangle IsNot Nothing Then
                                            met = New List(Of String)
                                            met.Add("") : met.Add("")
                                            met.Add($"{ExportKLTuong.WhatType(rdw.ItemSegmentType)} {rdw.Name}: -2.0*{rdw.Rectangle.GetBxH} = {(-rdw.Rectangle.Dai * rdw.Rectangle.Rong * 2).ToString(mformat)}")
                                            met.Add("") : met.Add("")
                                            ' Openings are removed from both faces: a 1 by 2.2
                                            ' door takes off 4.4.
                                            vmat += -rdw.Rectangle.Dai * rdw.Rectangle.Rong * 2
                                            met.Add("") : met.Add("")
                                            met.Add($"{ExportKLTuong.WhatType(rdw.ItemSegmentType)} {rdw.Name}")
                                            met.Add($"-2.0")
                                            met.Add($"{rdw.Rectangle.Dai.ToString(dformat)}")
                                            met.Add($"")
                                            met.Add($"{rdw.Rectangle.Rong.ToString(dformat)}")
                                            listMat.Add(met)
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    Next

                    ' The outside-line area is subtracted once per item, after all wall faces, and
                    ' only when tru03 is positive.
                    If tru03 > 0 Then
                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")
                        met.Add($"Trừ tường ngoài: {-(tru03.ToString(dformat))} = -{tru03.ToString(mformat)}")
                        met.Add("") : met.Add("")
                        vmat += -tru03
                        met.Add("") : met.Add("")
                        met.Add($"Tường ngoài:")
                        met.Add($"{-(tru03.ToString(dformat))}")
                        met.Add("") : met.Add("") : met.Add("")
                        listMat.Add(met)
                    End If

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    ' All three indices receive the same vmat and the same descriptions.
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "XÂY TRÁT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                Next

                ' The two outside-line items, 137 and 141, appear only when OutSides exist, and
                ' both get the same area.
                If FloorMat.OutSides.Count > 0 Then '-------------- mai dua
                    For Each pX In {137, 141}
                        ItemNew = New List(Of String)
                        ItemNew.Add(idx.ToString)
                        ItemNew.Add(gIDSAP(pX))
                        ItemNew.Add(gTen(pX))
                        ItemNew.Add(gDonVi(pX))

                        Dim listMat = New List(Of List(Of String))
                        Dim vmat As Double = 0
                        idx += 1 '---------
                        For Each winDoorFl In FloorMat.OutSides
                            Dim met As New List(Of String)
                            met.Add("") : met.Add("")

                            ' B is set again from the curve; it equals the value stored in the
                            ' tru03 loop.
                            winDoorFl.B = Curves.Length(winDoorFl.Curve) * 0.001
                            met.Add($"{tenTang}{winDoorFl.Name}: {winDoorFl.Count}*{winDoorFl.B.ToString(dformat)}*{(winDoorFl.H * 0.001).ToString(dformat)} = {(winDoorFl.Count * winDoorFl.B * winDoorFl.H * 0.001).ToString(mformat)}")
                            met.Add("") : met.Add("")
                            ' The row is added before its last columns are filled. Because the
                            ' list is held by reference, the later Add calls still land in this
                            ' row.
                            listMat.Add(met)
                            ' Same area as the label: Count*B*H*0.001.
                            vmat += winDoorFl.Count * 1 * winDoorFl.B * winDoorFl.H * 0.001

                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{winDoorFl.Name}")
                            met.Add($"{winDoorFl.Count}")
                            met.Add($"{winDoorFl.B.ToString(dformat)}")
                            met.Add($"")
                            met.Add($"{(winDoorFl.H * 0.001).ToString(dformat)}")

                            If selectedDoorWindow.Count > 0 Then
                                Dim dwInWall As List(Of ItemSegment) = selectedDoorWindow.Where(Function(x) winDoorFl.Items.Any(Function(ws1) TimGiaoCat.MinDist(x.P01, ws1.Curve, False) < 1.2 * x.T AndAlso TimGiaoCat.MinDist(x.P02, ws1.Curve, False) < 1.2 * x.T)).ToList
                                ' Reset for each outside group, so each group reports only its own
                                ' openings. An opening that matches two groups is subtracted in
                                ' both.
                                tru0304 = 0

                                If dwInWall.Any Then
                                    tru0304 -= dwInWall.Sum(Function(x) x.Rectangle.Dai * x.Rectangle.Rong)

                                    If tru0304 < 0 Then
                                        met = New List(Of String)
                                        met.Add("") : met.Add("")
                                        ' tru0304 is already negative, so it is printed as it is
                                        ' and added to vmat directly.
                                        met.Add($"Trừ cửa: {tru0304.ToString(dformat)} = {tru0304.ToString(dformat)}")
                                        met.Add("") : met.Add("")
                                        vmat += tru0304
                                        met.Add("") : met.Add("")
                                        met.Add($"Trừ cửa:")
                                        met.Add($"{tru0304.ToString(dformat)}")
                                        met.Add("") : met.Add("") : met.Add("")
                                        listMat.Add(met)
                                    End If
                                End If
                            End If
                        Next

                        ItemNew.Add(Draws.ToStr(vmat, 2))
                        ItemNew.Add(gSPrice(pX).ToString("#,###"))
                        ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                        OutData.Add(ItemNew)
                        OutData.AddRange(listMat)
                        DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "XÂY TRÁT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                    Next
                End If
                '-----end
                If FloorMat.Columns.Count > 0 OrElse FloorMat.Doors.Count > 0 Then
                    ' Column plastering by perimeter: Count*2*(B+H)*Height, all scaled from
                    ' millimetres. The block also appears when the floor has doors but no columns,
                    ' then with a total of zero.
                    Dim pX As Integer = 57 'Công tác trát trụ, cột, phù đầu cột, quấn dầm, dầm, gờ chỉ, đường viền (trát vữa thường) - Mác 75
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat = New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each col In FloorMat.Columns
                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")
                        Dim rec = New Mat_Bang_Dam.Rectangle(col.Curve)

                        Dim rtx As Boolean = rec.HasValue

                        ' B and H are the section sides and Height the column length, each
                        ' multiplied by 0.001.
                        Dim colRong As Double = col.B * 0.001
                        Dim colCao As Double = col.H * 0.001
                        Dim colDaiC As Double = col.Height * 0.001

                        Dim doRong As String = colRong.ToString(dformat)
                        Dim doCao As String = colCao.ToString(dformat)
                        Dim doDaiC As String = colDaiC.ToString(dformat)

                        Dim soCot As Integer = col.Count

                        Dim giaiPCD As String = $"{soCot}*2*({doRong}+{doCao})*{doDaiC}"
                        met.Add($"{tenTang}{col.Name}: {giaiPCD} = {((soCot * 2) * (colRong + colCao) * colDaiC).ToString(dformat)}")
                        met.Add("") : met.Add("")
                        ' The total adds the two-decimal string value, so one 220 by 300 column
                        ' 3300 high adds 2*(0.22+0.3)*3.3 = 3.432 as 3.43.
                        vmat += CDbl(((soCot * 2) * (colRong + colCao) * colDaiC).ToString(dformat))

                        ' Detail columns: count, "2" in the length slot, B+H as width and Height
                        ' as height.
                        met.Add("") : met.Add("") : met.Add($"{tenTang}{col.Name}") : met.Add($"{col.Count}") : met.Add($"2")
                        met.Add($"{(col.B * 0.001 + col.H * 0.001).ToString(dformat)}")
                        met.Add($"{(col.Height * 0.001).ToString(dformat)}")

                        listMat.Add(met)
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN CỘT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.Columns.Count > 0 OrElse FloorMat.Doors.Count > 0 Then
                    Dim pX As Integer = 58 'Công tác trát trụ, cột, phù đầu cột, quấn dầm, dầm, gờ chỉ, đường viền (trát đá rửa) - Mác 100
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))
                    Dim listMat = New List(Of List(Of String))

                    Dim vmat As Double = 0

                    idx += 1 '---------

                    For Each col In FloorMat.Columns
                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")
                        Dim rec = New Mat_Bang_Dam.Rectangle(col.Curve)

                        ' Section area from the curve, mm² to m², then rounded: 66000 becomes
                        ' 0.07.
                        Dim doDT As String = (col.Curve.Area * 10 ^ -6).ToString(dformat)
                        Dim rtx As Boolean = rec.HasValue

                        Dim doRong As String = (col.B * 0.001).ToString(dformat)
                        Dim doCao As String = (col.H * 0.001).ToString(dformat)
                        Dim doDaiC As String = (col.Height * 0.001).ToString(dformat)

                        Dim soCot As Integer = col.Count

                        ' The label shows B*H for rectangular sections and the curve area
                        ' otherwise. The quantity always uses the rounded curve area: 1*0.07*3.3 =
                        ' 0.231.
                        Dim giaiPCD As String = If(rtx, $"{soCot}*{doRong}*{doCao}*{doDaiC}", $"{soCot}*{doDT}*{doDaiC}")

                        met.Add($"{tenTang}{col.Name}: {giaiPCD} = {soCot * CDbl(doDT) * CDbl(doDaiC)}")
                        met.Add("") : met.Add("")
                        vmat += soCot * CDbl(doDT) * CDbl(doDaiC)
                        met.Add("") : met.Add("") : met.Add($"{tenTang}{col.Name}") : met.Add($"{col.Count}") : met.Add($"{doRong}")
                        met.Add($"{doCao}")
                        met.Add($"{doDaiC}")

                        listMat.Add(met)
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN CỘT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.Doors.Count > 0 Then
                    ' Doors: Count*Dai*Rong per group from its rectangle. The detail columns show
                    ' B and H scaled from millimetres.
                    Dim pX As Integer = 117
                    ItemNew = New List(Of String)

                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat = New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each door In FloorMat.Doors
                        Dim met = New List(Of String)
                        met.Add("") : met.Add("")
                        met.Add($"{tenTang}{ExportKLTuong.WhatType(door.ItemSegmentType)} {door.Name}: {door.Count}*({door.Rectangle.GetBxH}) = {(door.Count * door.Rectangle.Dai * door.Rectangle.Rong).ToString(mformat)}")
                        met.Add("") : met.Add("")

                        vmat += door.Count * (door.Rectangle.Dai * door.Rectangle.Rong)

                        met.Add("") : met.Add("") : met.Add($"{tenTang}{ExportKLTuong.WhatType(door.ItemSegmentType)} {door.Name}") : met.Add($"{door.Count}") : met.Add((0.001 * door.B).ToString(dformat)) : met.Add($"") : met.Add((0.001 * door.H).ToString(dformat))

                        listMat.Add(met)
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN NỘI THẤT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If
                '--exp-------------------------ốp trần
                If FloorMat.Ceilings.Count > 0 Then
                    ' Four ceiling items get the same area. The label branches on isRectangle
                    ' while the quantity branches on Rectangle.HasValue. Non-rectangular
                    ' quantities use the curve area in mm², so 12000000 gives 12.
                    For Each pX In {88, 90, 91, 92}
                        ItemNew = New List(Of String)
                        ItemNew.Add(idx.ToString)
                        ItemNew.Add(gIDSAP(pX))
                        ItemNew.Add(gTen(pX))
                        ItemNew.Add(gDonVi(pX))

                        Dim listMat As New List(Of List(Of String))
                        Dim vmat As Double = 0
                        idx += 1 '---------

                        For Each door In FloorMat.Ceilings
                            Dim met As New List(Of String)
                            met.Add("") : met.Add("")

                            If door.isRectangle Then
                                met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Ceiling)} {door.Name}: {door.Count}*({door.Rectangle.GetBxH}) = {(door.Count * door.Rectangle.Dai * door.Rectangle.Rong).ToString(mformat)}")
                            Else
                                ' The label area prefers Region.Area when Region passes IsNN,
                                ' otherwise the item's Area.
                                Dim ds As Double = If(door.Region.IsNN, door.Region.Area, door.Area)
                                met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Ceiling)} {door.Name}: {door.Count}*{(ds * 10 ^ -6).ToString(mformat)} = {(door.Count * ds * 10 ^ -6).ToString(mformat)}")

                            End If
                            met.Add("") : met.Add("")
                            If door.Rectangle.HasValue Then
                                vmat += door.Count * (door.Rectangle.Dai * door.Rectangle.Rong)

                                met.Add("") : met.Add("") : met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Ceiling)} {door.Name}") : met.Add($"{door.Count}") : met.Add($"{door.Rectangle.Dai.ToString(dformat)}") : met.Add($"{door.Rectangle.Rong.ToString(dformat)}") : met.Add($"")
                            Else
                                vmat += door.Count * door.Curve.Area * 10 ^ -6
                                ' For non-rectangular shapes the count column holds the whole area
                                ' and the dimension columns stay blank.
                                met.Add("") : met.Add("") : met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Ceiling)} {door.Name}") : met.Add($"{(door.Count * door.Curve.Area * 10 ^ -6).ToString(dformat)}") : met.Add($"") : met.Add($"") : met.Add($"")
                            End If

                            listMat.Add(met)
                        Next

                        ItemNew.Add(Draws.ToStr(vmat, 2))
                        ItemNew.Add(gSPrice(pX).ToString("#,###"))
                        ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                        OutData.Add(ItemNew)
                        OutData.AddRange(listMat)
                        DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN NỘI THẤT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                    Next
                End If
                '--exp-------------------------ốp chân tường,vách
                If FloorMat.Floors.Count > 0 Then
                    ' Floor finishing works like the ceilings, except that isRectangle selects
                    ' both the label and the quantity.
                    Dim pX As Integer = 86
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each door In FloorMat.Floors
                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")
                        If door.isRectangle Then
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Floor)} {door.Name}: {door.Count}*({door.Rectangle.GetBxH}) = {(door.Count * door.Rectangle.Dai * door.Rectangle.Rong).ToString(mformat)}")
                        Else
                            Dim ds As Double = If(door.Region.IsNN, door.Region.Area, door.Area)
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Floor)} {door.Name}: {door.Count}*{(ds * 10 ^ -6).ToString(mformat)} = {(door.Count * ds * 10 ^ -6).ToString(mformat)}")
                        End If
                        met.Add("") : met.Add("")
                        If door.isRectangle Then
                            vmat += door.Count * (door.Rectangle.Dai * door.Rectangle.Rong)
                            met.Add("") : met.Add("") : met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Floor)} {door.Name}") : met.Add($"{door.Count}") : met.Add($"{door.Rectangle.Dai.ToString(dformat)}") : met.Add($"{door.Rectangle.Rong.ToString(dformat)}") : met.Add($"")
                        Else
                            vmat += door.Count * door.Curve.Area * 10 ^ -6
                            met.Add("") : met.Add("") : met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Floor)} {door.Name}") : met.Add($"{(door.Count * door.Curve.Area * 10 ^ -6).ToString(dformat)}") : met.Add($"") : met.Add($"") : met.Add($"")
                        End If
                        listMat.Add(met)
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN ỐP LÁT", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                ' Bottom area of all beams, reused below as a deduction from slab formwork.
                Dim tru03daydam As Double = 0

                If FloorMat.FBeams.Count > 0 Then
                    For Each beam In FloorMat.FBeams
                        beam.Rectangle = New Mat_Bang_Dam.Rectangle(beam.Curve)
                        ' Count*Dai*Rong: two beams 4 long and 0.22 wide give 1.76.
                        tru03daydam += beam.Count * beam.Rectangle.Dai * beam.Rectangle.Rong
                    Next

                    ' Beam formwork: Count*Dai*(2*(H-T)+Rong), with H and T scaled from
                    ' millimetres. Dai 4, Rong 0.22, H 500 and T 100 give 4*(0.8+0.22) = 4.08.
                    Dim pX As Integer = 64
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each beam In FloorMat.FBeams
                        beam.Rectangle = New Mat_Bang_Dam.Rectangle(beam.Curve)

                        Dim dai As New List(Of String)
                        dai.Add("") : dai.Add("")

                        Dim txDai As String = beam.Rectangle.Dai.ToString(mformat)
                        Dim txRong As String = beam.Rectangle.Rong.ToString(mformat)
                        Dim txCao As String = (beam.ItemSegment.H * 0.001).ToString(mformat)
                        Dim txDay As String = (beam.ItemSegment.T * 0.001).ToString(mformat)

                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Beam)} {beam.Name}: {beam.Count}*{txDai}*(2*({txCao}-{txDay})+{txRong}) = {(beam.Count * txDai * (2 * (txCao - txDay) + txRong)).ToString(mformat)}")
                        dai.Add("") : dai.Add("")

                        ' The strings are implicitly converted back, so every dimension is rounded
                        ' to two decimals first; T is taken off H, so each side counts only H-T.
                        vmat += beam.Count * txDai * (2 * (txCao - txDay) + txRong)

                        dai.Add("") : dai.Add("")
                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Beam)} {beam.Name}") : dai.Add($"{beam.Count}") : dai.Add($"{txDai}") : dai.Add($"{txRong}") : dai.Add($"{txCao}")

                        listMat.Add(dai)
                    Next
                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.FBeams.Count > 0 Then
                    'Dinh mức Ván khuôn dầm, giằng - chiều cao ≤28m Xây dựng 
                    Dim pX As Integer = 65
                    ' Beam volume Count*Dai*(H-T)*Rong: the same beam gives 4*0.4*0.22 = 0.352.
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each beam In FloorMat.FBeams
                        beam.Rectangle = New Mat_Bang_Dam.Rectangle(beam.Curve)

                        Dim dai As New List(Of String)
                        dai.Add("") : dai.Add("")

                        Dim txDai As String = beam.Rectangle.Dai.ToString(mformat)
                        Dim txRong As String = beam.Rectangle.Rong.ToString(mformat)
                        Dim txCao As String = (beam.ItemSegment.H * 0.001).ToString(mformat)
                        Dim txDay As String = (beam.ItemSegment.T * 0.001).ToString(mformat)

                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Beam)} {beam.Name}: {beam.Count}*{txDai}*({txCao}-{txDay})*{txRong} = {(beam.Count * txDai * (txCao - txDay) * txRong).ToString(mformat)}")
                        dai.Add("") : dai.Add("")

                        vmat += beam.Count * txDai * (txCao - txDay) * txRong

                        dai.Add("") : dai.Add("")
                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Beam)} {beam.Name}") : dai.Add($"{beam.Count}") : dai.Add($"{txDai}") : dai.Add($"{txRong}") : dai.Add($"{txCao}")

                        listMat.Add(dai)
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.LanhTos.Count > 0 Then
                    ' Lintel formwork: both sides plus the bottom, with the bottom shortened by a
                    ' bearing length at each end.
                    Dim pX As Integer = 77
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each beam In FloorMat.LanhTos
                        beam.Rectangle = New Mat_Bang_Dam.Rectangle(beam.Curve)
                        Dim txDai As String = beam.Rectangle.Dai.ToString(mformat)
                        Dim txRong As String = beam.Rectangle.Rong.ToString(mformat)
                        Dim txCao As String = (beam.ItemSegment.H * 0.001).ToString(mformat)
                        Dim truLT As Double = 0

                        Dim gte As New Line(beam.ItemSegment.P01, beam.ItemSegment.P02)
                        ' Takes the first door or window whose midpoint lies within its own
                        ' thickness T of the lintel line; other opening types are ignored.
                        Dim founded = selectedDoorWindow.FirstOrDefault(Function(x) (x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window) AndAlso TimGiaoCat.MinDist(mdl_ve.MidPointTo(x.P01, x.P02, 0.5), gte, False) < x.T)

                        If founded.IsNN Then
                            ' Lintel length minus opening width, still unscaled, rounded through
                            ' the string; with no match it stays 0.
                            truLT = (beam.ItemSegment.P01.Dist2d(beam.ItemSegment.P02) - founded.P01.Dist2d(founded.P02)).ToString(mformat)
                        End If

                        ' Half the excess, scaled by 0.001, is the bearing per end: 1400 against a
                        ' 1000 door gives 0.2.
                        truLT = (truLT * 0.001 / 2).ToString(mformat)

                        Dim dai As New List(Of String)
                        dai.Add("") : dai.Add("")
                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Melronia)} {beam.Name}: {beam.Count}*({txDai}*2*{txCao}+({txDai}-2*{truLT})*{txRong}) = {(beam.Count * (txDai * 2 * txCao + (txDai - 2 * truLT) * txRong)).ToString(mformat)}")
                        dai.Add("") : dai.Add("")

                        ' Count*(Dai*2*H + (Dai-2*truLT)*Rong): Dai 1.4, H 0.2, Rong 0.22 and
                        ' truLT 0.2 give 0.56 + 0.22 = 0.78.
                        vmat += beam.Count * (txDai * 2 * txCao + (txDai - 2 * truLT) * txRong)

                        dai.Add("") : dai.Add("")
                        dai.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Melronia)} {beam.Name}") : dai.Add($"{beam.Count}") : dai.Add($"{txDai}") : dai.Add($"{txRong}") : dai.Add($"{txCao}")

                        listMat.Add(dai)
                    Next
                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.LanhTos.Count > 0 Then
                    ' Lintel concrete volume Count*Dai*H*Rong: the same lintel gives 1.4*0.2*0.22
                    ' = 0.0616, printed as 0.06.
                    Dim pX As Integer = 79
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat As New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each beam In FloorMat.LanhTos
                        beam.Rectangle = New Mat_Bang_Dam.Rectangle(beam.Curve)

                        Dim txDai As String = beam.Rectangle.Dai.ToString(mformat)
                        Dim txRong As String = beam.Rectangle.Rong.ToString(mformat)
                        Dim txCao As String = (beam.ItemSegment.H * 0.001).ToString(mformat)

                        Dim met As New List(Of String)
                        met.Add("") : met.Add("")

                        met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Melronia)} {beam.Name}: {beam.Count}*{txDai}*{txCao}*{txRong} = {(beam.Count * txDai * txCao * txRong).ToString(mformat)}")
                        met.Add("") : met.Add("")

                        vmat += beam.Count * txDai * txCao * txRong

                        met.Add("") : met.Add("")
                        met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.Melronia)} {beam.Name}") : met.Add($"{beam.Count}") : met.Add($"{txDai}") : met.Add($"{txRong}") : met.Add($"{txCao}")

                        listMat.Add(met)
                    Next
                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.Sans.Count > 0 Then
                    ' Slab formwork area: rectangle sides, or Region/Area plus LTArea converted
                    ' from mm². The beam bottoms are taken off once.
                    Dim pX As Integer = 67
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat = New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each slab In FloorMat.Sans
                        Dim met As New List(Of String)
                        Dim day As Double = slab.ItemSegment.T * 0.001
                        If day < 0.01 Then day *= 10
                        If day < 0.01 Then day = 0.1
                        Dim soLuong = slab.Count

                        met.Add("") : met.Add("")

                        If slab.isRectangle Then
                            Dim span As String = slab.Rectangle.Dai.ToString(dformat)
                            Dim rong As String = slab.Rectangle.Rong.ToString(dformat)

                            ' Span and width are rounded to two decimals as strings and multiplied
                            ' back, e.g. 4.567 by 3.2 uses 4.57*3.2.
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}: {soLuong}*{span}*{rong} = {(soLuong * CDbl(span) * CDbl(rong)).ToString(mformat)}")
                            met.Add("") : met.Add("")

                            vmat += soLuong * CDbl(span) * CDbl(rong)
                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}") : met.Add($"{slab.Count}") : met.Add($"{span}") : met.Add($"{rong}") : met.Add($"")
                        Else
                            Dim Douu As Double = If(slab.Region.IsNN, slab.Region.Area, slab.Area)
                            ' Non-rectangular slabs add LTArea to the plan area before conversion:
                            ' 20000000 plus 500000 gives 20.5.
                            Dim tdtich = ((Douu + slab.LTArea) * 10 ^ -6).ToString(mformat)

                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}: {soLuong}*{tdtich} = {(soLuong * CDbl(tdtich)).ToString(mformat)}")

                            met.Add("") : met.Add("")

                            vmat += soLuong * CDbl(tdtich)

                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}")
                            ' For non-rectangular slabs the count column holds count times area
                            ' and the dimension columns stay blank.
                            met.Add($"{soLuong * CDbl(tdtich)}")
                            met.Add($"")
                            met.Add($"")
                            met.Add($"")
                        End If

                        listMat.Add(met)

                        ' The beam-bottom deduction is attached after the first slab row and then
                        ' reset, so it applies once per floor and is printed unformatted.
                        If tru03daydam > 0 Then
                            met = New List(Of String) From {"", ""}
                            vmat -= tru03daydam
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} Trừ đáy dầm: -{tru03daydam} = -{tru03daydam}")
                            met.Add("") : met.Add("") : met.Add("") : met.Add("")
                            met.Add($"Trừ đáy dầm:") : met.Add($"-{tru03daydam}")
                            met.Add("") : met.Add("") : met.Add("")
                            listMat.Add(met)
                            tru03daydam = 0
                        End If
                    Next

                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

                If FloorMat.Sans.Count > 0 Then
                    ' Slab concrete volume: the same areas times the thickness day, without the
                    ' beam-bottom deduction.
                    Dim pX As Integer = 68
                    ItemNew = New List(Of String)
                    ItemNew.Add(idx.ToString)
                    ItemNew.Add(gIDSAP(pX))
                    ItemNew.Add(gTen(pX))
                    ItemNew.Add(gDonVi(pX))

                    Dim listMat = New List(Of List(Of String))
                    Dim vmat As Double = 0
                    idx += 1 '---------

                    For Each slab In FloorMat.Sans
                        Dim met As New List(Of String)
                        ' Thickness from T with fallbacks: 100 gives 0.1, 5 gives 0.005 and then
                        ' 0.05, and 0 ends at 0.1.
                        Dim day As Double = slab.ItemSegment.T * 0.001
                        If day < 0.01 Then day *= 10
                        If day < 0.01 Then day = 0.1
                        Dim soLuong = slab.Count

                        met.Add("") : met.Add("")

                        If slab.isRectangle Then
                            Dim span As String = slab.Rectangle.Dai.ToString(dformat)
                            Dim rong As String = slab.Rectangle.Rong.ToString(dformat)

                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}: {soLuong}*{span}*{rong}*{day} = {(soLuong * CDbl(span) * CDbl(rong) * day).ToString(mformat)}")

                            met.Add("") : met.Add("")

                            ' Rectangular volume uses the rounded span and width: 1*4.57*3.2*0.1 =
                            ' 1.4624.
                            vmat += soLuong * CDbl(span) * CDbl(rong) * day
                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}") : met.Add($"{slab.Count}") : met.Add($"{span}") : met.Add($"{rong}") : met.Add($"{day}")
                        Else
                            Dim Douu As Double = If(slab.Region.IsNN, slab.Region.Area, slab.Area)
                            ' Same area as in the formwork block, so both slab items agree on plan
                            ' area.
                            Dim tdtich = ((Douu + slab.LTArea) * 10 ^ -6).ToString(mformat)

                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}: {soLuong}*{tdtich}*{day} = {(soLuong * CDbl(tdtich) * day).ToString(mformat)}")

                            met.Add("") : met.Add("")

                            vmat += soLuong * CDbl(tdtich) * day
                            met.Add("") : met.Add("")
                            met.Add($"{tenTang}{ExportKLTuong.WhatType(ItemSegmentType.SanBT)} {slab.Name}")
                            met.Add($"{soLuong}")
                            ' Non-rectangular rows put the count in the count column and count
                            ' times area in the length column.
                            met.Add($"{soLuong * CDbl(tdtich)}")
                            met.Add($"")
                            met.Add($"")
                        End If

                        listMat.Add(met)
                    Next
                    ItemNew.Add(Draws.ToStr(vmat, 2))
                    ItemNew.Add(gSPrice(pX).ToString("#,###"))
                    ItemNew.Add((gSPrice(pX) * vmat).ToString("#,###"))
                    OutData.Add(ItemNew)
                    OutData.AddRange(listMat)
                    DuToan.TaiFileDinhMuc.UpdateDM(DKL(pX), vmat, "PHẦN KẾT CẤU", listMat.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
                End If

            Next

            ' The grand total is computed by mdll_TKL.TinhTongCong from the rows built for all
            ' floors.
            Dim tongCong As Double = mdll_TKL.TinhTongCong(OutData)
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
                ' The text box is optional; when it is Nothing only the grid is updated.
                txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần tường là: " & tongCong.ToString("#,###") & " VNĐ"
            End If

            ' The grid is replaced only when there is at least one row besides the header;
            ' otherwise the previous ItemsSource stays.
            If OutData.Count > 1 Then
                dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(OutData).DefaultView
            End If

        Catch ex As Exception
            ' Any failure above, including an index beyond the loaded tables, ends up here with
            ' message and stack trace. The grid keeps its previous contents because ItemsSource is
            ' assigned last.
            System.Windows.MessageBox.Show("Lỗi tính khối lượng tường: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub

End Class
