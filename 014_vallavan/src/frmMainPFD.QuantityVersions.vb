' Builds a pile-foundation quantity and cost table from tagged polylines selected in the drawing
' and shows it in the Data123 grid. The same partial form also handles the hover and click
' behaviour of the four link icons, saving control state on close, a list of named setting
' versions kept in a user file, and the licence-gated grid export. In Lay_Khoi_luong_mong_coc,
' selected curves become cls_mong_coc_infor records. These are merged into groups of identical
' foundations and converted to Mong_Coc objects. Each cost line pulls its code, name, unit and
' unit price from DKL after DuToan.TinhDonGia.Calculate has filled it. Version handling shares
' PATH_FILE_USER_STORE, DATA_VERSION and NameVersion: loading sets the first two, list selection
' sets the third, and deletion reads it back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every selected foundation outline, totals eight cost lines over all foundation groups,
    ''' writes the grand total to txt_tong_gia_tri_cong_trinh, fills Data123, and switches to the
    ''' last tab. Cancelling the selection leaves the grid and total untouched.
    ''' </summary>
    Public Sub Lay_Khoi_luong_mong_coc()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' DXF code 0 with "*POLYLINE" is a wildcard on the entity type name, so both lightweight
        ' and old-style polylines pass. The -3 / 1001 pair keeps only entities that carry extended
        ' data registered under APP_XDATA_MONG_COC.
        Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter({New TypedValue(0, "*POLYLINE"), New TypedValue(-3), New TypedValue(1001, APP_XDATA_MONG_COC)}))
        If psr.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Dim db = HostApplicationServices.WorkingDatabase
        Dim data As New List(Of List(Of String))
        '---------------------------------------------------
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim curSpace As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId,
                                                                OpenMode.ForWrite), BlockTableRecord)

            Dim mong_cocs As New List(Of cls_mong_coc_infor)
            For Each item As SelectedObject In psr.Value
                ' Objects that are not Curve-derived are skipped instead of failing the cast.
                Dim cv = TryCast(tr.GetObject(item.ObjectId, OpenMode.ForRead), Curve)
                If cv Is Nothing Then
                    Continue For
                End If
                ' Each curve is checked again for its xdata, so only curves that actually carry it
                ' become records.
                If cv.GetXDataForApplication(APP_XDATA_MONG_COC) Is Nothing Then
                    Continue For
                End If

                Dim mc As New cls_mong_coc_infor(cv)
                mong_cocs.Add(mc)

            Next

            ' Groups are formed in the order of first appearance. The first record with a given
            ' set of values becomes the group's representative, and later matches only raise its
            ' Count and add their curve to its CVS.
            Dim gr_mong_cocs As New List(Of cls_mong_coc_infor)
            Dim mong_cocs_main As New List(Of mdl_class_CauKien.Mong_Coc)

            For Each k In mong_cocs
                Dim p = gr_mong_cocs.FirstOrDefault(Function(x) Math.Abs(Draws.ToDouble(x.KL_coc) -
                                                                         Draws.ToDouble(k.KL_coc)) < 0.00001 _
                                And Math.Abs(Draws.ToDouble(x.L) - Draws.ToDouble(k.L)) < 0.00001 _
                                And Math.Abs(Draws.ToDouble(x.H) - Draws.ToDouble(k.H)) < 0.00001 _
                                And x.dao_dat_may_mc = k.dao_dat_may_mc _
                                And x.dao_dat_thucong_mc = k.dao_dat_thucong_mc _
                                And x.dap_dat_mc = k.dap_dat_mc _
                                And x.BT_lot_mc = k.BT_lot_mc _
                                And x.VK_lot_mc = k.VK_lot_mc _
                                And x.BT_mc = k.BT_mc _
                                And x.VK_mc = k.VK_mc _
                                And x.thep_mc = k.thep_mc _
                                And x.Ten_mc = k.Ten_mc
                                )
                If p IsNot Nothing Then
                    p.Count += 1
                    p.CVS.Add(k.Curve)
                Else
                    ' A new group's curve collection is created here and seeded with its own
                    ' curve. Its Count starts at whatever the constructor set.
                    gr_mong_cocs.Add(k)
                    k.CVS = New DBObjectCollection
                    k.CVS.Add(k.Curve)
                End If
            Next

            For Each k In gr_mong_cocs
                ' Only group representatives reach mong_cocs_main. Its order drives the 1-based
                ' numbers shown in every detail row below.
                mong_cocs_main.Add(k.ToMong_Coc())
            Next

            '-----------------------------------
            Dim data_ As New List(Of String)


            ' The header row has six cells. Summary rows below also have six, but detail rows have
            ' only four.
            data_.Add("Mã hiệu")
            data_.Add("Nội dung công việc")
            data_.Add("Đơn vị")
            data_.Add("Khối lượng")
            data_.Add("Đơn giá")
            data_.Add("Thành tiền")

            data.Add(data_)


            ' The price table, norm set and quantity list are reloaded on every run. DKL is the
            ' list that Calculate then prices.
            DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang
            DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' The three percentages come from stored user settings, with defaults 10.9, 12.0 and
            ' 8.0. Text that CDouble cannot read falls back to 0.
            Dim cpGT As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9") ' Chi phí gián tiếp
            Dim cpLN As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0") ' Thuế giá trị gia tăng

            DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, DuToan.TaiFileDinhMuc.CDouble(cpGT, 0), _
                DuToan.TaiFileDinhMuc.CDouble(cpLN, 0), DuToan.TaiFileDinhMuc.CDouble(cpVAT, 0))
            '-----------------------------------
            Dim tiendcs = (From x In DKL Select x.DonGia).ToList
            Dim manhomcongtac = (From x In DKL Select x.MaHieu).ToList
            Dim congtac = (From x In DKL Select x.TenCongViec).ToList
            Dim donvis = (From x In DKL Select x.DonVi).ToList


            '---------------------------------------------------------------------------------------------
            Dim data1 As New List(Of List(Of String))
            ' One accumulator is reset before each of the eight blocks and holds that block's
            ' quantity total.
            Dim so_khoi_luong_dao_dat As Double = 0
            data_ = New List(Of String)

            ' Each block adds one summary row: code, name and unit taken from a fixed DKL
            ' position, then total quantity, unit price and amount. After it come one detail row
            ' per foundation group.
            data_.Add(manhomcongtac(16)) ' manhomcongtac
            data_.Add(congtac(16)) ' congtac
            data_.Add(donvis(16)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Detail label is name, group number, the formula text and the value at 2 places.
                ' For example, a third group named M with value 12.5 reads "M3: <formula> = "
                ' followed by ToStr(12.5, 2).
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.dao_dat_may_mcs + " = " + ToStr(k.dao_dat_may_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                ' The total adds the value ToMong_Coc produced for each group. It is not
                ' multiplied by Count here.
                so_khoi_luong_dao_dat += k.dao_dat_may_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            ' Format "#,###" drops decimals and uses the current culture's grouping, so 1234567.4
            ' shows as 1,234,567. A zero value shows as an empty string.
            data_.Add(tiendcs(16).ToString("#,###")) ' don gia
            data_.Add((tiendcs(16) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            ' The summary row goes in before its detail rows, so the table reads as heading then
            ' breakdown.
            data.Add(data_)
            data.AddRange(data1)

            ''---
            data_ = New List(Of String)

            data_.Add(manhomcongtac(17)) ' manhomcongtac
            data_.Add(congtac(17)) ' congtac
            data_.Add(donvis(17)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern as the first block, using the hand-excavation text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.dao_dat_thucong_mcs + " = " + ToStr(k.dao_dat_thucong_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.dao_dat_thucong_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(17).ToString("#,###")) ' don gia
            data_.Add((tiendcs(17) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '---
            data_ = New List(Of String)

            data_.Add(manhomcongtac(18)) ' manhomcongtac
            data_.Add(congtac(18)) ' congtac
            data_.Add(donvis(18)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the backfill text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.dap_dat_mcs + " = " + ToStr(k.dap_dat_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.dap_dat_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(18).ToString("#,###")) ' don gia
            data_.Add((tiendcs(18) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '---------------------------------------------------------------------------------------------
            ' --------
            data_ = New List(Of String)

            data_.Add(manhomcongtac(19)) ' manhomcongtac
            data_.Add(congtac(19)) ' congtac
            data_.Add(donvis(19)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the lining formwork text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.VK_lot_mcs + " = " + ToStr(k.VK_lot_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.VK_lot_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(19).ToString("#,###")) ' don gia
            data_.Add((tiendcs(19) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            ' --------
            data_ = New List(Of String)

            data_.Add(manhomcongtac(20)) ' manhomcongtac
            data_.Add(congtac(20)) ' congtac
            data_.Add(donvis(20)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the lining concrete text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.BT_lot_mcs + " = " + ToStr(k.BT_lot_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.BT_lot_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(20).ToString("#,###")) ' don gia
            data_.Add((tiendcs(20) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            '----------
            ' --------
            data_ = New List(Of String)

            data_.Add(manhomcongtac(21)) ' manhomcongtac
            data_.Add(congtac(21)) ' congtac
            data_.Add(donvis(21)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the foundation formwork text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.VK_mcs + " = " + ToStr(k.VK_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.VK_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(21).ToString("#,###")) ' don gia
            data_.Add((tiendcs(21) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            ' --------
            data_ = New List(Of String)

            data_.Add(manhomcongtac(22)) ' manhomcongtac
            data_.Add(congtac(22)) ' congtac
            data_.Add(donvis(22)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the steel text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.thep_mcs + " = " + ToStr(k.thep_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.thep_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(22).ToString("#,###")) ' don gia
            data_.Add((tiendcs(22) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            ' --------
            data_ = New List(Of String)

            data_.Add(manhomcongtac(23)) ' manhomcongtac
            data_.Add(congtac(23)) ' congtac
            data_.Add(donvis(23)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                ' Same pattern, using the foundation concrete text and value.
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.BT_mcs + " = " + ToStr(k.BT_mc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.BT_mc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(23).ToString("#,###")) ' don gia
            data_.Add((tiendcs(23) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            ' --------
            data_ = New List(Of String)

            ' The last block takes its code, name, unit and price from position 105 and sums
            ' KL_coc for each group.
            data_.Add(manhomcongtac(105)) ' manhomcongtac
            data_.Add(congtac(105)) ' congtac
            data_.Add(donvis(105)) ' donvi

            data1 = New List(Of List(Of String))
            so_khoi_luong_dao_dat = 0
            For Each k In mong_cocs_main
                Dim data_data As New List(Of String)
                data_data.Add("") ' manhomcongtac
                data_data.Add(k.Ten_mc + CStr(mong_cocs_main.IndexOf(k) + 1) + ": " + k.KL_cocs + " = " + ToStr(k.KL_coc, 2)) ' congtac
                data_data.Add("") ' donvi
                data_data.Add("") ' khoi luong
                so_khoi_luong_dao_dat += k.KL_coc

                data1.Add(data_data)
            Next
            data_.Add(ToStr(so_khoi_luong_dao_dat, 2)) ' khoi luong
            data_.Add(tiendcs(105).ToString("#,###")) ' don gia
            data_.Add((tiendcs(105) * so_khoi_luong_dao_dat).ToString("#,###")) ' thanh tien

            data.Add(data_)
            data.AddRange(data1)
            '-----------------
            Dim tongtienxaydung As Double = 0
            ' Skipping the header, only rows with six cells and a non-empty sixth cell count,
            ' which are the summary rows. Their amount strings are parsed back with CDbl under the
            ' same culture that formatted them. The total therefore sums already-rounded amounts,
            ' and zero amounts, shown as empty, are left out.
            For Each s In data.Skip(1)
                If s.Count >= 6 AndAlso s(5) <> "" Then
                    tongtienxaydung += CDbl(s(5))
                End If
            Next

            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & tongtienxaydung.ToString("#,###") & " VNĐ"
            '-----------------------------------------
            tr.Commit()
        End Using
        ' Existing grid rows are replaced. Rows with four cells fill only the first four columns.
        If data.Count > 1 Then

            Data123.Rows.Clear()
            For Each k In data

                Data123.Rows.Add(k.ToArray)

            Next
        End If
        ' Switching to the last tab brings the result table into view.
        TabControl1.SelectedIndex = TabControl1.TabCount - 1
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Each icon click opens its stored link constant with the system's default handler.
        Process.Start(link_WB)
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub
    ''' <summary>
    ''' All four icons share one initialSize field. Entering an icon records its size and grows it
    ''' by 10% each way, for example 40x40 to 44x44, and leaving restores that recorded size. This
    ''' relies on each enter being followed by its own leave.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        Me.pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        Me.pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        Me.pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Me.Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

    Private Sub frmMainPFD_FormClosing(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' On close, the form's control settings are written under "vallaVan\mong_coc_new".
        RegistryHelper_lanhto.SaveAllSettings("vallaVan\mong_coc_new", Me)
    End Sub

    Private Sub btn_Save_file_Click(sender As Object, e As EventArgs) Handles btn_Save_file.Click
        Project_Save_As()
    End Sub

    ''' <summary>
    ''' Saves the form's current settings as a named version in PATH_FILE_USER_STORE. On success it
    ''' reloads the version list and puts KYHIEU plus the returned suffix back in the name box.
    ''' </summary>
    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Try
            Dim versionName As String = Me.txtVersionName.Text.Trim()

            ' The name is trimmed first, so a name made only of spaces is rejected as empty.
            If String.IsNullOrEmpty(versionName) Then
                MsgBox("Bạn chưa nhập tên!", MsgBoxStyle.Information, "Thông báo!")
                Exit Sub
            End If

            Dim result_save As String = mdl_new_open_save.SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, versionName)

            ' Success is recognised by "OK" anywhere in the returned text. The part after the
            ' first "|" is the suffix used for the new name. Any other reply is shown to the user
            ' as is.
            If result_save.Contains("OK") Then
                LoadDataToListView(PATH_FILE_USER_STORE)
                Dim pp As String = result_save.Split("|")(1)
                Me.txtVersionName.Text = KYHIEU & pp
                MsgBox("Lưu xong!", MsgBoxStyle.Information, "Thông báo!")
            Else
                MessageBox.Show("Thông báo: " & result_save, "Message")
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the version list from a settings file and remembers that file as the current store
    ''' for later saves and deletes.
    ''' </summary>
    Public Sub LoadDataToListView(fileName As String)
        Me.lvVersion.Items.Clear()

        Me.PATH_FILE_USER_STORE = fileName
        ' DATA_VERSION and the store path are replaced before the format check, so a rejected file
        ' still becomes the current data. An empty file gives an empty list with no message.
        DATA_VERSION = mdl_new_open_save.OpenSettingAsVersion(fileName)

        If DATA_VERSION.Count > 0 Then
            Dim ff As String = DATA_VERSION.FirstOrDefault.FormName
            ' Only the first entry's FormName is compared with this form's Name. A mismatch shows
            ' a message and leaves the list empty.
            If ff <> Me.Name Then
                MsgBox("File không đúng định dạng!", MsgBoxStyle.MsgBoxHelp, "Thông báo!")
                Exit Sub
            Else
                For Each s As VerisonState In DATA_VERSION

                    Dim item As New ListViewItem(s.Name)

                    Me.lvVersion.Items.Add(item)

                Next
            End If

        End If

    End Sub

    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click
        Project_Open2()
    End Sub

    ''' <summary>
    ''' This event fires on both select and deselect, so the code acts only while an item is
    ''' selected. The stored NameVersion is what the delete button later uses.
    ''' </summary>
    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged


        If lvVersion.SelectedItems.Count > 0 Then
            Dim selectedItem = lvVersion.SelectedItems(0)
            Me.NameVersion = selectedItem.SubItems(0).Text

            ' Lookup is by name, and the first match wins when names repeat. The matched version's
            ' saved control values are then written back into the form.
            Dim cc As VerisonState = Me.DATA_VERSION.Where(Function(x) x.Name = NameVersion).FirstOrDefault
            mdl_new_open_save.RestoreSettingsToForm(Me, cc.ListVerison)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the last selected version, asking for confirmation first. The list reloads only when
    ''' the delete call returns True. NameVersion is not cleared afterwards, so it still holds the
    ''' deleted name.
    ''' </summary>
    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        If Not String.IsNullOrEmpty(Me.NameVersion) Then
            Dim result = MessageBox.Show("Bạn có muốn xóa: " & Me.NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)

            If result = DialogResult.Yes Then
                Dim delete_ = mdl_new_open_save.DeleteVerisonStateByName(PATH_FILE_USER_STORE, Me.NameVersion)

                If delete_ Then
                    MsgBox("Xóa thành công!", MsgBoxStyle.Information, "Thông báo!")
                    LoadDataToListView(PATH_FILE_USER_STORE)
                Else
                    MsgBox("Xóa thất bại!", MsgBoxStyle.Information, "Thông báo!")
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' The grid is exported and a thank-you line written to the command line only when
    ''' Kiem_Tra_Ban_Quyen99 returns True. Otherwise a new Active_main form is shown as a modal
    ''' dialog through the host application.
    ''' </summary>
    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim op_bq As New Active_main
        Dim check As Boolean = op_bq.Kiem_Tra_Ban_Quyen99

        If check = True Then
            Xuat_tl_excel_ok(Data123)
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
        Else
            Dim frm As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End If
    End Sub


#Region "End User Form"
#End Region

End Class
