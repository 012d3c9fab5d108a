' Builds a foundation quantity and cost table from footing outlines picked in the drawing and
' shows it in a grid, with a clipboard export and handlers that keep half-size fields in step with
' the footing size. tong_hop_kl reads the selected polylines that carry the footing xdata and
' sorts them by position. It merges identical footings into groups and turns each group into a
' Mong_Don. It then loads the price, norm and quantity tables, runs the unit-price calculation and
' writes rows per work item. The copy button reads that grid back cell by cell, so it only has
' something to export after the takeoff has run.
Imports System.IO.File
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices.DatabaseSummaryInfoBuilder
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Colors.ColorMethod
Imports System.Math
Imports Autodesk.AutoCAD.Windows.ToolPalette
Imports Autodesk.AutoCAD
Imports System.ComponentModel
Imports ExcelDataReader
Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds rows of strings: a six-column header, then eight blocks each made of a summary row
    ''' (code, description, unit, total quantity, unit price, amount) and one four-column detail row
    ''' per footing group. DKL must hold at least eight items because indexes 0 to 7 are read
    ''' directly. With fewer, the list indexing throws and neither the grid nor the total label is
    ''' updated.
    ''' </summary>
    Public Sub tong_hop_kl()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' The wildcard matches polyline entity types, and the xdata pair keeps only entities
        ' registered under the footing application name. A cancelled or empty pick returns before
        ' anything is opened or changed.
        Dim res = ed.GetSelection(New SelectionFilter(New TypedValue() _
        {
            New TypedValue(DxfCode.Start, "*POLYLINE"),
            New TypedValue(DxfCode.XDataStart),
            New TypedValue(DxfCode.ExtendedDataRegAppName, mdl_mong_don_s.APP_XDATA_MONG_DON_MB)
        }))
        If res.Status <> PromptStatus.OK Then Return
        Dim db As Database = HostApplicationServices.WorkingDatabase


        Dim list_mong_don As List(Of List(Of String)) = New List(Of List(Of String))

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim listCV As List(Of Curve) = New List(Of Curve)

            For Each bId As SelectedObject In res.Value
                Dim curve = TryCast(tr.GetObject(bId.ObjectId, OpenMode.ForRead), Curve)
                ' Entities without extents are dropped here because the sort below needs the
                ' centre of their bounding box.
                If curve Is Nothing OrElse curve.GetXDataForApplication(mdl_mong_don_s.APP_XDATA_MONG_DON_MB) Is Nothing OrElse curve.Bounds Is Nothing Then Continue For
                listCV.Add(curve)
            Next

            ' Sorts by bounding-box centre X rounded to 0.1 ascending, then by Y descending
            ' (negated). For example, centres (10.04, 5) and (10.01, 8) both round to X 10.0, so
            ' the one at Y 8 comes first. This order fixes which curve founds each group and
            ' therefore the group numbering shown in the detail rows.
            Dim orderListCV = listCV _
                .OrderBy(Function(x) Math.Round(Mat_Bang_Cot.Coords.Center(x.Bounds.Value).X, 1)).ThenBy(Function(x) Math.Round(-Mat_Bang_Cot.Coords.Center(x.Bounds.Value).Y, 1)) _
                .Select(Function(x) New RecInfo(x)).ToList()

            Dim listRec As List(Of RecInfo) = New List(Of RecInfo)
            For Each rc In orderListCV
                ' A curve with the same footing sizes and steel as an earlier group (IsEquals) is
                ' merged into it. Count rises and the curve joins CVS. Otherwise it starts a new group.
                Dim rcFind As RecInfo = listRec.FirstOrDefault(Function(r) r.IsEquals(rc))

                If rcFind IsNot Nothing Then
                    rcFind.Count += 1
                    rcFind.CVS.Add(rc.Curve)
                Else
                    listRec.Add(rc)
                    ' Only the first member of a group creates CVS, so a later curve is always
                    ' added to an existing collection.
                    rc.CVS = New DBObjectCollection()
                    rc.CVS.Add(rc.Curve)
                End If
            Next


            Dim list_mong_don1 As List(Of mdl_class_CauKien.Mong_Don) = New List(Of mdl_class_CauKien.Mong_Don)
            For Each rc As RecInfo In listRec
                ' One Mong_Don per group, in first-appearance order; all quantities in the table
                ' come from the members of these objects.
                list_mong_don1.Add(rc.ToMong_Don())
            Next
            Dim ma_hieu_mong_dons As List(Of String) = New List(Of String)
            ' Header row; summary rows also carry six entries so their values line up under these
            ' columns.
            ma_hieu_mong_dons.Add("Mã hiệu")
            ma_hieu_mong_dons.Add("Nội dung công việc")
            ma_hieu_mong_dons.Add("Đơn vị")
            ma_hieu_mong_dons.Add("Khối lượng")
            ma_hieu_mong_dons.Add("Đơn giá")
            ma_hieu_mong_dons.Add("Thành tiền")
            list_mong_don.Add(ma_hieu_mong_dons)
            ' DMS must be loaded before DKL because DKL is built from it. Calculate then needs all
            ' three tables to fill in the unit price of each DKL item.
            DGT = vallavan.DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            DMS = vallavan.DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            DKL = vallavan.DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' The rates are kept as strings in the settings store, with 10.9, 12.0 and 8.0 as
            ' defaults when nothing has been saved. Each is passed through CDouble2 with 0 as its
            ' second argument before use.
            Dim cpGT As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(vallavan.DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")

            vallavan.DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, vallavan.DuToan.TaiFileDinhMuc.CDouble2(cpGT, 0), vallavan.DuToan.TaiFileDinhMuc.CDouble2(cpLN, 0), vallavan.DuToan.TaiFileDinhMuc.CDouble2(cpVAT, 0))

            ' These four lists run in parallel with DKL, so index i in each refers to the same
            ' work item.
            Dim list_don_gia As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList()
            Dim list_ma_hieu As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList()
            Dim list_noi_dung As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList()
            Dim list_don_vi As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList()

            Dim mong_don_s As List(Of List(Of String)) = New List(Of List(Of String))
            Dim cong_don As Double = 0
            Dim mong_don As List(Of String) = New List(Of String)
            ' First work item: its quantity is the sum over all groups of dao_dat_may_md.
            mong_don.Add(list_ma_hieu(0))
            mong_don.Add(list_noi_dung(0))
            mong_don.Add(list_don_vi(0))

            Dim TB As List(Of String)
            mong_don_s = New List(Of List(Of String))
            cong_don = 0

            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                ' Detail label: group name, its 1-based position from IndexOf, then ": ", the
                ' formula string and " = " with the value to two decimals. For the third group
                ' this reads like "<name>3: <formula> = <value>". Columns 0, 2 and 3 stay empty,
                ' so only the description column is filled.
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.dao_dat_may_mds & " = " & Draws.ToStr(item.dao_dat_may_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.dao_dat_may_md
                mong_don_s.Add(TB)
            Next
            ' Total quantity for the item is the running sum built in the loop above.
            mong_don.Add(Draws.ToStr(cong_don, 2))

            mong_don.Add((list_don_gia(0)).ToString("#,###"))
            ' Amount is unit price times total quantity. The "#,###" format turns zero into an
            ' empty string, so a zero amount leaves column 5 blank.
            mong_don.Add((list_don_gia(0) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)


            ' The same block repeats for items 1 to 7. Each block resets cong_don and mong_don_s
            ' and uses its own pair of members: a formula string ending in "s" and its numeric
            ' value.
            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(1))
            mong_don.Add(list_noi_dung(1))
            mong_don.Add(list_don_vi(1))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.dao_dat_thucong_mds & " = " & Draws.ToStr(item.dao_dat_thucong_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.dao_dat_thucong_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(1)).ToString("#,###"))
            mong_don.Add((list_don_gia(1) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(2))
            ' Index 2 uses dap_dat_mds and dap_dat_md.
            mong_don.Add(list_noi_dung(2))
            mong_don.Add(list_don_vi(2))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.dap_dat_mds & " = " & Draws.ToStr(item.dap_dat_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.dap_dat_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(2)).ToString("#,###"))
            mong_don.Add((list_don_gia(2) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(3))
            ' Index 3 uses VK_lot_mds and VK_lot_md.
            mong_don.Add(list_noi_dung(3))
            mong_don.Add(list_don_vi(3))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.VK_lot_mds & " = " & Draws.ToStr(item.VK_lot_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.VK_lot_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(3)).ToString("#,###"))
            mong_don.Add((list_don_gia(3) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(4))
            ' Index 4 uses BT_lot_mds and BT_lot_md.
            mong_don.Add(list_noi_dung(4))
            mong_don.Add(list_don_vi(4))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.BT_lot_mds & " = " & Draws.ToStr(item.BT_lot_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.BT_lot_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(4)).ToString("#,###"))
            mong_don.Add((list_don_gia(4) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(5))
            ' Index 5 uses VK_mds and VK_md.
            mong_don.Add(list_noi_dung(5))
            mong_don.Add(list_don_vi(5))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.VK_mds & " = " & Draws.ToStr(item.VK_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.VK_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(5)).ToString("#,###"))
            mong_don.Add((list_don_gia(5) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(6))
            ' Index 6 uses thep_mds and thep_md.
            mong_don.Add(list_noi_dung(6))
            mong_don.Add(list_don_vi(6))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.thep_mds & " = " & Draws.ToStr(item.thep_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.thep_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(6)).ToString("#,###"))
            mong_don.Add((list_don_gia(6) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            mong_don = New List(Of String)
            mong_don.Add(list_ma_hieu(7))
            ' Index 7 uses BT_mds and BT_md.
            mong_don.Add(list_noi_dung(7))
            mong_don.Add(list_don_vi(7))

            mong_don_s = New List(Of List(Of String))
            cong_don = 0
            For Each item In list_mong_don1
                TB = New List(Of String)
                TB.Add("")
                TB.Add(item.Ten_md & list_mong_don1.IndexOf(item) + 1 & ": " & item.BT_mds & " = " & Draws.ToStr(item.BT_md, 2))
                TB.Add("")
                TB.Add("")
                cong_don += item.BT_md
                mong_don_s.Add(TB)
            Next

            mong_don.Add(Draws.ToStr(cong_don, 2))
            mong_don.Add((list_don_gia(7)).ToString("#,###"))
            mong_don.Add((list_don_gia(7) * cong_don).ToString("#,###"))
            list_mong_don.Add(mong_don)
            list_mong_don.AddRange(mong_don_s)

            ' tính giá trị phần móng
            Dim tong_tien As Double = 0
            ' Skips the header. Detail rows have four entries and are excluded by the count check,
            ' so only summary rows add to the total. A blank amount (zero) is also skipped, and
            ' the formatted string is converted implicitly back to Double.
            For Each row In list_mong_don.Skip(1)
                If row.Count >= 6 _
           AndAlso row(5) <> "" _
           Then
                    tong_tien += row(5)
                End If
            Next
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & tong_tien.ToString("#,###") & " VNĐ"

            tr.Commit()


        End Using

        ' đưa danh sách lên datagridView
        If list_mong_don.Count > 1 Then
            ' Clears earlier results so each run replaces the table rather than appending to it.
            Data123.Rows.Clear()
            For Each row In list_mong_don
                Data123.Rows.Add(row.ToArray())
            Next
        End If

        TabControl1.SelectedIndex = (TabControl1.TabCount - 2)

    End Sub




    ''' <summary>
    ''' Exports only when the licence check passes; otherwise it opens the Active_main dialog
    ''' modally. Cells are joined with tabs and rows with line feeds, which Excel splits into
    ''' columns and rows on paste. An empty grid exits without touching the clipboard.
    ''' </summary>
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim objectcheckbanquyen99 = New Active_main()
        Dim ssfd As Boolean = objectcheckbanquyen99.Kiem_Tra_Ban_Quyen99()

        If ssfd = True Then
            If Data123.Rows.Count = 0 Then Exit Sub
            Dim lines As New List(Of String)

            For Each row As DataGridViewRow In Data123.Rows
                Dim fields As New List(Of String)
                For Each cell As DataGridViewCell In row.Cells
                    ' Empty cells become empty strings so later columns keep their positions in
                    ' the pasted text.
                    fields.Add(If(cell.Value Is Nothing, "", cell.Value.ToString()))
                Next
                lines.Add(String.Join(vbTab, fields)) ' Dùng Tab để tách cột
            Next

            Clipboard.SetText(String.Join(vbLf, lines)) ' Dùng xuống dòng để tách dòng
            MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")

            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            ed.WriteMessage("" & vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")
        Else
            Dim f2 = New Active_main()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f2)
        End If

    End Sub

    Private Sub txt_Xmong_TextChanged(sender As Object, e As EventArgs) Handles txt_Xmong.TextChanged
        ' Val reads the leading number and gives 0 for text that does not start with one. For
        ' example, "2.4" makes the X half-size 1.2 and "abc" makes it 0. set_up_mong_lech then
        ' recalculates using the new value.
        txt_Xcc1.Text = Val(txt_Xmong.Text) / 2
        set_up_mong_lech()
    End Sub

    Private Sub txt_Ymong_TextChanged(sender As Object, e As EventArgs) Handles txt_Ymong.TextChanged
        ' Same rule for the Y direction: the half-size field gets half of the footing size in Y
        ' before set_up_mong_lech runs.
        txt_Ycc1.Text = Val(txt_Ymong.Text) / 2
        set_up_mong_lech()
    End Sub

    ''' <summary>
    ''' Each click rebuilds the grid and the total label from a new selection.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        tong_hop_kl()
    End Sub

    ''' <summary>
    ''' Delegates to Lay_11Diem_DaiXY.
    ''' </summary>
    Private Sub Laykichthuoc_Click(sender As Object, e As EventArgs) Handles Laykichthuoc.Click
        Lay_11Diem_DaiXY()
    End Sub

End Class
