' Builds a bored-pile cost table from polylines picked in the active AutoCAD drawing and shows it
' in a DataGridView. Picked curves that carry this module's XData are sorted by the centre of
' their bounding box. Each one is wrapped as a CocKhoanNhoiInfor, merged with identical piles into
' a group, and each group becomes a Coc_khoan_nhoi. The norm and price lists are then reloaded
' into the module fields and into the shared THONGKELANHTO_VALLAVAN.DKL, and unit prices are
' calculated. Ten fixed DKL entries then get quantities summed over all groups. The grand total is
' left in txtGiaTriChuyen for other code to read.
Imports ExcelDataReader
Imports System.Configuration
Imports Microsoft.Office.Interop
Imports vallavan.mdl_class_CauKien
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Module mdl_KL_CKN
    ''' <summary>
    ''' Registered application name that both the selection filter and the per-curve check require,
    ''' so polylines without XData under this name are never counted.
    ''' </summary>
    Public Const APP_XDATA_KL_CKN_VALLAVAN As String = "KL_CKN_VALLAVAN"
    ''' <summary>
    ''' Norm list, replaced by TaiFileDinhMuc.TaiFile on every run of tong_hop_kl_CKN, so it always
    ''' holds the latest load.
    ''' </summary>
    Private DMS As New List(Of DinhMuc)
    ''' <summary>
    ''' Price list, replaced by TaiFileDinhMuc.TaiFileGiaThang on every run, before DMS is reloaded.
    ''' </summary>
    Private DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' Set at the end of tong_hop_kl_CKN to a sentence holding the grand total; a cancelled
    ''' selection exits earlier and leaves the previous value in place.
    ''' </summary>
    Public txtGiaTriChuyen As String
    ''' <summary>
    ''' Data123 gets a header row, then for each of ten work items a summary row followed by one
    ''' detail row per pile group; detail rows only fill the second cell.
    ''' </summary>
    Public Sub tong_hop_kl_CKN(ByVal Data123 As DataGridView)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        ' The filter pairs the *POLYLINE type pattern with XDataStart and the registered
        ' application name, so AutoCAD only lets the user pick polylines that carry this
        ' application's XData.
        Dim selectionResult As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {
           New TypedValue(DxfCode.Start, "*POLYLINE"),
           New TypedValue(DxfCode.XDataStart),
           New TypedValue(DxfCode.ExtendedDataRegAppName, APP_XDATA_KL_CKN_VALLAVAN)
       }))
        ' A cancelled or failed selection ends the command before any list is loaded or the grid
        ' is touched.
        If selectionResult.Status <> PromptStatus.OK Then Exit Sub

        Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim list_output As New List(Of List(Of String))
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)

            '-----------------------Lọc danh sách đường polyline hợp lệ------------------
            Dim polyLines As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve)
            ' Each picked object is checked again: it must cast to Curve, still have XData for the
            ' application and have Bounds, because the sort reads Bounds.Value. Survivors are
            ' ordered by centre X rounded to 0.1, then by Y descending; centres (10.04, 5) and
            ' (10.01, 8) both round to X 10.0, so the one at Y 8 comes first.
            For Each selObj As SelectedObject In selectionResult.Value
                ' Với mỗi phần tử được chọn, ta lấy object tương ứng từ transaction và kiểm tra có phải là đường Polyline không
                Dim curve = TryCast(tr.GetObject(selObj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead),
                                           Autodesk.AutoCAD.DatabaseServices.Curve)
                '-----------------------kiem tra xem curve có XData = APP_XDATA_KL_CKN_VALLAVAN và có Bounds
                If curve IsNot Nothing AndAlso curve.GetXDataForApplication(APP_XDATA_KL_CKN_VALLAVAN) IsNot Nothing AndAlso
               curve.Bounds.HasValue Then
                    ' Curve đó là polyline hợp lệ
                    polyLines.Add(curve)
                End If
            Next

            ' Sắp xếp danh sách polyLines theo tọa độ X, sau đó theo tọa độ Y
            Dim sortedPolyLines As List(Of Autodesk.AutoCAD.DatabaseServices.Curve) =
           polyLines.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)) _
                    .ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)).ToList()

            ' Lưu curve vào list_CK_XD
            Dim list_CK_XD As List(Of CocKhoanNhoiInfor) = sortedPolyLines _
                 .Select(Function(x) New CocKhoanNhoiInfor(x)).ToList()
            '----------------------nhóm các cọc có cùng thông số---------------
            Dim groupedNames As New List(Of CocKhoanNhoiInfor)

            Dim list_coc_khoan_nhoi As New List(Of mdl_class_CauKien.Coc_khoan_nhoi)
            ' The first pile with a given dk_coc, cdc and tong_kl_thep becomes the group's
            ' representative, and later exact matches only raise its Count and add their curve to
            ' its CVS. Groups keep the sorted order of their first member, and values that differ
            ' by any amount start a separate group.
            For Each x In list_CK_XD
                ' Kiểm tra nếu nhóm có sẵn với cùng 'cdc,dk_coc,tong_kl_thep'
                Dim matchingCK As CocKhoanNhoiInfor = groupedNames.FirstOrDefault(
                    Function(g) g.dk_coc = x.dk_coc AndAlso g.cdc = x.cdc AndAlso g.tong_kl_thep = x.tong_kl_thep)

                If matchingCK IsNot Nothing Then
                    ' Nếu có nhóm phù hợp, thêm curve hiện tại vào nhóm đó
                    matchingCK.Count += 1
                    ' The matching representative keeps the merged curves, so non-representative
                    ' entries never get their own CVS.
                    matchingCK.CVS.Add(x.Curve)
                Else
                    ' Nếu không có nhóm phù hợp, tạo một nhóm mới
                    groupedNames.Add(x)
                    ' A new collection is created only for representatives, and its first item is
                    ' the representative's own curve. For example, three identical piles give one
                    ' group whose CVS holds three curves.
                    x.CVS = New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                    x.CVS.Add(x.Curve)
                End If
            Next
            For Each oGN In groupedNames
                ' Conversion runs only after grouping is finished, so each representative already
                ' has its final Count and CVS.
                list_coc_khoan_nhoi.Add(oGN.ToCoc_Khoan_Nhoi)
            Next

            '-------------------Lấy khối lượng từ bảng tính-----------------------------------
            'Giá trị đầu ra của bảng tính
            'List<List<String>>
            '(mã hiệu/nội dung/đơn vị/khối lượng/đơn giá/thành tiền)

            Dim line_list As List(Of String)
            '--line0

            line_list = New List(Of String)
            ' Column order used by every summary row: code, description, unit, quantity, unit
            ' price, amount.
            line_list.Add("Mã hiệu")
            line_list.Add("Nội dung công việc")
            line_list.Add("Đơn vị")
            line_list.Add("Khối lượng")
            line_list.Add("Đơn giá")
            line_list.Add("Thành tiền")

            list_output.Add(line_list)

            '-----Phần Cọc khoan nhồi-------------
            DGT = TaiFileDinhMuc.TaiFileGiaThang()
            ' DMS must be loaded before the DKL build on the next step, because that call takes
            ' DMS as input.
            DMS = TaiFileDinhMuc.TaiFile(Nothing)

            ' DKL is shared module state and is rebuilt on every run. Calculate then fills its
            ' prices from DMS, DGT and the three percentage settings.
            THONGKELANHTO_VALLAVAN.DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' Each setting is read from the stored Setting section and falls back to 10.9, 12.0 or
            ' 8.0 when no value is stored. The string is then passed to Maths.CDouble with 0.0 as
            ' its second argument.
            Dim cpGT = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")
            TinhDonGia.Calculate(THONGKELANHTO_VALLAVAN.DKL, DMS, DGT, Maths.CDouble(cpGT, 0.0), Maths.CDouble(cpLN, 0.0), Maths.CDouble(cpVAT, 0.0))
            ' These four lists are projected from DKL in the same order, so one index points to
            ' the same DKL entry in each. The fixed indices 127 to 136 used below must exist, or
            ' the list access throws.
            Dim dongia = THONGKELANHTO_VALLAVAN.DKL.Select(Function(x) x.DonGia).ToList
            Dim masohieu = THONGKELANHTO_VALLAVAN.DKL.Select(Function(x) x.MaHieu).ToList
            Dim tencongviec = THONGKELANHTO_VALLAVAN.DKL.Select(Function(x) x.TenCongViec).ToList
            Dim donvi = THONGKELANHTO_VALLAVAN.DKL.Select(Function(x) x.DonVi).ToList

            '-----------------------------------
            'List này chứa line_list
            Dim output As New List(Of List(Of String))

            '----------------------------
            Dim sumAll As Double = 0.0
            line_list = New List(Of String)
            ' Every DKL quantity is reset to zero first, so quantities left from an earlier run
            ' are cleared before the ten entries below are updated.
            For Each x In THONGKELANHTO_VALLAVAN.DKL
                x.KhoiLuong = 0.0
            Next
            '------------------------------------------------------------------------------------
            '--------------------------------------------
            'Mã hiệu/nội dung/đơn vị/khối lượng/đơn giá/thành tiền
            '-----------Cọc khoan nhồi-----------

            '----------------------------
            line_list.Add(masohieu(127))
            ' Each item block follows the same steps. The summary row takes its code, description
            ' and unit from one DKL index. The block then adds one detail row per group, showing
            ' the group's label and its value rounded to two places, and sums the raw values.
            line_list.Add(tencongviec(127))
            line_list.Add(donvi(127))
            output = New List(Of List(Of String))
            sumAll = 0.0

            ' Worked example: groups with L_khoan 24.5 and 30.25 give sumAll 54.75. With a unit
            ' price of 100000, the amount is 5475000 before it is formatted with #,###.
            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.L_khoans & " = " & Draws.ToStr(Convert.ToDouble(x.L_khoan), 2),
                "",
                ""
               }
                ' The sum uses the unrounded value, not the two-decimal text, so it can differ
                ' slightly from adding the displayed detail values.
                sumAll += Convert.ToDouble(x.L_khoan)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            ' The #,### format turns zero into an empty string, so an item with no price or no
            ' quantity shows a blank cell; the grand total later skips blank cells.
            line_list.Add(dongia(127).ToString("#,###"))
            line_list.Add((dongia(127) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            ' Detail rows are added straight after their summary row, so the grid shows each item
            ' followed by its breakdown.
            list_output.AddRange(output)

            ' Each detail row is joined with no separator before being passed on, so UpdateDM gets
            ' only the label-and-value text of the second cell for each group.
            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(127), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '---------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 128, using each group's Xuc_dats label and Xuc_dat value.
            line_list.Add(masohieu(128))
            line_list.Add(tencongviec(128))
            line_list.Add(donvi(128))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Xuc_dats & " = " & Draws.ToStr(Convert.ToDouble(x.Xuc_dat), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Xuc_dat)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(128).ToString("#,###"))
            line_list.Add((dongia(128) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(128), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '---------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 129, using Bom_dds and Bom_dd.
            line_list.Add(masohieu(129))
            line_list.Add(tencongviec(129))
            line_list.Add(donvi(129))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Bom_dds & " = " & Draws.ToStr(Convert.ToDouble(x.Bom_dd), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Bom_dd)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(129).ToString("#,###"))
            line_list.Add((dongia(129) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(129), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '---------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 130, using ong_casings and ong_casing.
            line_list.Add(masohieu(130))
            line_list.Add(tencongviec(130))
            line_list.Add(donvi(130))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.ong_casings & " = " & Draws.ToStr(Convert.ToDouble(x.ong_casing), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.ong_casing)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(130).ToString("#,###"))
            line_list.Add((dongia(130) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(130), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '---------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 131, using Theps and Thep.
            line_list.Add(masohieu(131))
            line_list.Add(tencongviec(131))
            line_list.Add(donvi(131))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Theps & " = " & Draws.ToStr(Convert.ToDouble(x.Thep), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Thep)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(131).ToString("#,###"))
            line_list.Add((dongia(131) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(131), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '----------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 132, using Coc_nois and Coc_noi.
            line_list.Add(masohieu(132))
            line_list.Add(tencongviec(132))
            line_list.Add(donvi(132))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Coc_nois & " = " & Draws.ToStr(Convert.ToDouble(x.Coc_noi), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Coc_noi)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(132).ToString("#,###"))
            line_list.Add((dongia(132) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(132), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '----------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 133, using Be_tongs and Be_tong.
            line_list.Add(masohieu(133))
            line_list.Add(tencongviec(133))
            line_list.Add(donvi(133))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Be_tongs & " = " & Draws.ToStr(Convert.ToDouble(x.Be_tong), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Be_tong)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(133).ToString("#,###"))
            line_list.Add((dongia(133) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(133), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '----------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 134, using Con_kes and Con_ke.
            line_list.Add(masohieu(134))
            line_list.Add(tencongviec(134))
            line_list.Add(donvi(134))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Con_kes & " = " & Draws.ToStr(Convert.ToDouble(x.Con_ke), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Con_ke)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(134).ToString("#,###"))
            line_list.Add((dongia(134) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(134), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '----------------------
            line_list = New List(Of String)
            ' Same steps for DKL entry 135, using Ong_Theps and Ong_Thep.
            line_list.Add(masohieu(135))
            line_list.Add(tencongviec(135))
            line_list.Add(donvi(135))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Ong_Theps & " = " & Draws.ToStr(Convert.ToDouble(x.Ong_Thep), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Ong_Thep)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(135).ToString("#,###"))
            line_list.Add((dongia(135) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(135), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)

            '----------------------
            line_list = New List(Of String)
            ' Same steps for the last item, DKL entry 136, using Dap_dau_cocs and Dap_dau_coc.
            line_list.Add(masohieu(136))
            line_list.Add(tencongviec(136))
            line_list.Add(donvi(136))
            output = New List(Of List(Of String))
            sumAll = 0.0

            For Each x In list_coc_khoan_nhoi
                Dim line As New List(Of String) From {
                "",
                x.Dap_dau_cocs & " = " & Draws.ToStr(Convert.ToDouble(x.Dap_dau_coc), 2),
                "",
                ""
               }
                sumAll += Convert.ToDouble(x.Dap_dau_coc)
                output.Add(line)
            Next

            line_list.Add(Draws.ToStr(sumAll, 2))
            line_list.Add(dongia(136).ToString("#,###"))
            line_list.Add((dongia(136) * sumAll).ToString("#,###"))
            list_output.Add(line_list)
            list_output.AddRange(output)

            TaiFileDinhMuc.UpdateDM(THONGKELANHTO_VALLAVAN.DKL(136), sumAll, "CỌC KHOAN NHỒI", output.Select(Function(x) String.Join("", x)).ToList)
            '---------------------
            Dim SumOfTotal As Double = 0.0
            ' Skip(1) drops the header, whose last cell is text. Only summary rows have six cells,
            ' since detail rows have four, and blank amounts are skipped. CDbl reads the grouped
            ' text back with the current culture, so "5,475,000" becomes 5475000 where the comma
            ' is the group separator.
            For Each line_temp In list_output.Skip(1)
                If line_temp.Count >= 6 AndAlso line_temp(5) <> "" Then SumOfTotal += CDbl(line_temp(5))
            Next
            ' The total is formatted with #,###, so a zero total leaves an empty number in the
            ' sentence.
            txtGiaTriChuyen = "Tổng giá trị phần cọc khoan nhồi là: " & SumOfTotal.ToString("#,###") & " VNĐ"
            ' Committing ends the transaction that kept the curves open for reading while
            ' CocKhoanNhoiInfor was built.
            tr.Commit()
        End Using
        If list_output.Count > 1 Then
            ' Existing rows are cleared, and each inner list becomes one grid row in column order;
            ' four-cell detail rows leave the last columns empty.
            Data123.Rows.Clear()
            For Each nguyenVat In list_output
                Data123.Rows.Add(nguyenVat.ToArray)
            Next
        End If
    End Sub


End Module
