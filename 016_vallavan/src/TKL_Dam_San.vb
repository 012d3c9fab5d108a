' Adds one floor's beam and slab data from the active AutoCAD drawing to a list of floors, then
' rebuilds a priced estimate table from every floor stored so far. TKL_Dam_San_VALLAVAN asks for a
' floor name and a selection. It drops entities tagged as columns, reads the floor outline, floor
' items and beams through the Mat_Bang_Dam helpers, and can read two steel tables. The result is
' stored as a TangInfo in DsTang. TinhKhoiLuong then reloads the norm lists, prices them, and
' writes six items (DKL indices 67, 68, 69, 64, 65 and 66, in that order). Each item is a summary
' row followed by 12-column detail rows. The table goes to the DataGrid and the grand total to the
' TextBox.
Imports System.Windows
Imports System.Windows.Controls
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices

Public Class TKL_Dam_San
    ''' <summary>
    ''' DMS, DKL and DGT are replaced on every TinhKhoiLuong call. DKL is public, so after a scan
    ''' callers can read the quantities and prices of this pass from it.
    ''' </summary>
    Dim DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' One entry per scanned floor. ThepSan and ThepDam hold empty CauKienInfor objects when the
    ''' user declined to read a steel table. The steel sections check Steels for Nothing or empty
    ''' before using them.
    ''' </summary>
    Private Class TangInfo
        Public TenTang As String
        Public FLS As Mat_Bang_Dam.FloorSumary
        Public ThepSan As Mat_Bang_Dam.CauKienInfor
        Public ThepDam As Mat_Bang_Dam.CauKienInfor
        Public Bmids As List(Of AcadDb.ObjectId)
        ''' <summary>
        ''' When set, this replaces FLS.Thickm in every thickness-dependent formula for this floor,
        ''' in sections 67, 68, 64 and 65.
        ''' </summary>
        Public OverrideThick As Double? = Nothing
    End Class
    Private Class DamSanFloorItem
        Public TenTang As String
        Public TenSan As String
        Public DienTich As Double
        Public ChuVi As Double
        Public Count As Integer
        Public ChieuDay As Double
        Public Dai As Double
        Public Rong As Double
        Public HasDaiRong As Boolean
    End Class

    Private Class DamSanThepItem
        Public TenTang As String
        Public D10 As Double
        Public D18 As Double
        Public D18p As Double
    End Class

    ''' <summary>
    ''' Overwritten by each scan with that call's flag, and applied to all stored floors when the
    ''' table is rebuilt. An earlier floor is therefore recalculated under the latest flag.
    ''' </summary>
    Private _usingFloorConcrete As Boolean = False

    Private Class DamSanBeamItem
        Public TenTang As String
        Public TenDam As String
        Public B As Double
        Public H As Double
        Public ChieuDaySan As Double
        Public Count As Integer
        Public Length As Double
        Public CurveVKLength As Double
    End Class
    ''' <summary>
    ''' Grows by one entry per completed scan and is never cleared in this class, so each rebuild
    ''' sums every floor scanned so far.
    ''' </summary>
    Dim DsTang As New List(Of TangInfo)

    ''' <summary>
    ''' Stops without touching DsTang in three cases: the name is blank or cancelled, the selection
    ''' is empty, or no floor plan is found. Only a fully read floor is appended and triggers the
    ''' rebuild.
    ''' </summary>
    Public Sub TKL_Dam_San_VALLAVAN(dtg_Tong_KL As System.Windows.Controls.DataGrid, txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox, Optional usingFloorConcrete As Boolean = False, Optional overrideThick As Double? = Nothing)
        ' The default name counts stored floors: with two floors already in DsTang it offers "Tầng
        ' 3". Cancelling the InputBox returns an empty string, which ends the method.
        Dim tenTang As String = InputBox("Nhập tên tầng (VD: Tầng 1, Tầng 2, ...):", "Quét Dầm Sàn", "Tầng " & (DsTang.Count + 1).ToString)
        If String.IsNullOrWhiteSpace(tenTang) Then Return

        Dim floorSumary As New Mat_Bang_Dam.FloorSumary
        floorSumary.Name = tenTang
        floorSumary.Prefix = tenTang

        ' Starts empty and is filled by ReadNamedFloors, which receives it as an argument. It is
        ' then used both for beam grouping and as the stored Bmids.
        Dim bmIds As List(Of AcadDb.ObjectId)
        bmIds = New List(Of AcadDb.ObjectId)

        Dim bmids_sel As List(Of AcadDb.ObjectId)
        bmids_sel = Mat_Bang_Dam.EDs.Select(Mat_Bang_Dam.EDs.ED)
        If bmids_sel.Count = 0 Then Return

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        Dim beamids As New List(Of AcadDb.ObjectId)

        ' The document is locked for the read, and the transaction comes from the database of the
        ' first selected id. GetObject opens ids without erased objects but forces open those on
        ' locked layers. Ids that do not cast to Entity are kept as beams, since only a non-null
        ' entity with the column XData is skipped.
        Using doc.LockDocument()
            ' Filter beams that are not columns
            Using tr As AcadDb.Transaction = bmids_sel.Item(0).Database.TransactionManager.StartTransaction()
                For Each id As AcadDb.ObjectId In bmids_sel
                    Dim ent = TryCast(tr.GetObject(id, AcadDb.OpenMode.ForRead, False, True), AcadDb.Entity)
                    ' Entities carrying XData under "MIVELIA.VHH.COL" are dropped from the beam list.
                    If ent IsNot Nothing AndAlso ent.GetXDataForApplication("MIVELIA.VHH.COL") IsNot Nothing Then
                        Continue For
                    End If
                    beamids.Add(id)
                Next
                ' Nothing is modified in this transaction; committing just closes it normally.
                tr.Commit()
            End Using
        End Using

        ' Receives only the ids that survived the column filter. It fills floorSumary (outline,
        ' floors, thickness) and the bmIds list. The boolean flags are passed as they stand.
        Mat_Bang_Dam.ApplyFloorNames.ReadNamedFloors(floorSumary, beamids, bmIds, True, True, False)

        ' A floor needs both an outline curve and at least one named floor item. Otherwise the
        ' user is told to reselect, and nothing is stored.
        If Not (floorSumary.Curve IsNot Nothing AndAlso floorSumary.Floors IsNot Nothing AndAlso floorSumary.Floors.Any) Then
            MessageBox.Show("Không tìm thấy mặt bằng sàn nào. Vui lòng chọn lại.", "Thông báo")
            Return
        End If

        ' FLS.Beams is assigned only when beam ids were found. Otherwise it keeps whatever
        ' ReadNamedFloors left, and sections 64 and 65 skip the floor when Beams is Nothing or
        ' empty.
        If bmIds.Any Then
            Dim msgErrorBeams As List(Of String) = New List(Of String)
            floorSumary.Beams = Mat_Bang_Dam.DocMatBangDam.TongHopDam(bmIds, msgErrorBeams, floorSumary)

            ' Runs after Beams is assigned, so it works on the grouped beams of this summary.
            Mat_Bang_Dam.DocMatBangDam.CalculateLength(floorSumary, False)
        End If

        ' ====== Read TKL Sàn ======
        Dim cksan As New Mat_Bang_Dam.CauKienInfor
        Dim ckdam As New Mat_Bang_Dam.CauKienInfor

        If MessageBox.Show("Bạn có muốn lấy thép SÀN từ bảng thống kê không?", "Thông báo", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
            ' The same reader serves slab and beam steel. The user picks a different table on
            ' Curs.Editor for each question.
            cksan = Mat_Bang_Dam.DocBangTongHopThep.DocBangTH(Curs.Editor, tenTang)
        End If

        If MessageBox.Show("Bạn có muốn lấy thép DẦM từ bảng thống kê không?", "Thông báo", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
            ckdam = Mat_Bang_Dam.DocBangTongHopThep.DocBangTH(Curs.Editor, tenTang)
        End If

        ' ====== Save result ======
        Dim tangInf As New TangInfo With {
            .TenTang = tenTang,
            .FLS = floorSumary,
            .ThepSan = cksan,
            .ThepDam = ckdam,
            .Bmids = bmIds,
            .OverrideThick = overrideThick
        }
        ' The floor is stored first and the flag second, so the rebuild that follows sees the new
        ' floor and the current flag.
        DsTang.Add(tangInf)
        _usingFloorConcrete = usingFloorConcrete
        TinhKhoiLuong(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)
    End Sub

    ''' <summary>
    ''' Rebuilds listTT from scratch on every call. Row 0 is the 12-name header. Each item adds a
    ''' 7-value summary row (number, code, name, unit, quantity, unit price, amount), then detail
    ''' rows of 12 values: formula text in column 2, and the name, count, length, width and height
    ''' in columns 7 to 11.
    ''' </summary>
    Private Sub TinhKhoiLuong(dtg_Tong_KL As System.Windows.Controls.DataGrid, txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox)
        Dim listTT As New List(Of List(Of String))
        Dim m_TT As New List(Of String)
        ' Tạo hàng đầu tiên chứa tên cột
        m_TT = New List(Of String)({"STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng", "Đơn giá", "Thành tiền", "Tên", "Số lượng", "Dài", "Rộng", "Cao"})
        listTT.Add(m_TT)

        ' The running item number. It is incremented once per section, so the six sections are
        ' numbered 1 to 6 in the order they are written.
        Dim d As Integer = 1

        ' The norm lists are reloaded and Calculate prices DKL before any quantity is added, so
        ' DonGias below reflect the current settings.
        Me.DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang
        DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
        DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

        ' The settings' application name is the namespace of the Type class itself
        ' (GetType(...).GetType()), not of DinhMuc. Code writing these values must use the same
        ' expression. Missing settings fall back to "10.9", "12.0" and "8.0", and unparsable text
        ' becomes 0 through CDouble.
        Dim cpGT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
        DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, Mat_Bang_Dam.Maths.CDouble(cpGT, 0), Mat_Bang_Dam.Maths.CDouble(cpLN, 0), Mat_Bang_Dam.Maths.CDouble(cpVAT, 0))

        ' CLear
        Dim DonGias As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
        Dim MaHieus As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
        Dim TenCongViecs As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
        Dim DonVis As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList

        ' Every norm's quantity is zeroed first, so quantities from an earlier rebuild do not
        ' remain once this pass passes its totals to UpdateDM.
        For Each dm In DKL
            dm.KhoiLuong = 0
        Next

        ' "0.###" keeps up to three decimals and drops trailing zeros, so 2.5 prints as "2.5" and
        ' 0.12345 as "0.123". "0.####" is used only for floor areas.
        Dim _format_tinh_toan = "0.###"
        Dim _format_tinh_toan_d = "0.####"
        Dim _format_tinh_toan_kl = "0.###"

        ' dam + san : 67
        If DsTang.Any Then
            Dim m_Dam_San As New List(Of String) From {d.ToString, MaHieus(67), TenCongViecs(67), DonVis(67)}
            Dim listTT_Dam_San As New List(Of List(Of String))
            Dim DienTichDamSan As Double = 0

            d += 1
            For Each tangItem In DsTang
                Dim mDamSanAnItem As New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                listTT_Dam_San.Add(mDamSanAnItem)

                If tangItem.FLS.Curve IsNot Nothing Then
                    Dim p As Double = tangItem.FLS.P
                    ' The override wins when present; otherwise the thickness read from the floor
                    ' summary is used.
                    Dim t_TD_Dam_San As Double = If(tangItem.OverrideThick.HasValue, tangItem.OverrideThick.Value, tangItem.FLS.Thickm)

                    ' Rectangle is tested for Nothing before HasValue; without a rectangle the
                    ' summary's P is used instead of 2*(Dai+Rong).
                    Dim x As Boolean = tangItem.FLS.Rectangle IsNot Nothing AndAlso tangItem.FLS.Rectangle.HasValue

                    Dim DS As Double
                    Dim ks As String
                    If x Then
                        Dim dai As Double = tangItem.FLS.Rectangle.Dai
                        Dim rong As Double = tangItem.FLS.Rectangle.Rong
                        DS = 2 * (dai + rong) * t_TD_Dam_San
                        ks = $"{tangItem.TenTang}.0: 2*({dai.ToString(_format_tinh_toan)}+{rong.ToString(_format_tinh_toan)})*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(DS, 2)}"
                    Else
                        ' Example: P = 32 and thickness 0.12 give 3.84, the same as the rectangle
                        ' case for a 10 by 6 outline.
                        DS = p * t_TD_Dam_San
                        ks = $"{tangItem.TenTang}.0: {p.ToString(_format_tinh_toan)}*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(DS, 2)}"
                    End If

                    DienTichDamSan += DS
                    ' The detail name gets a ".0" suffix. The count column shows "2" for the
                    ' rectangle form (two sides of each length) or "1" for P. The length column
                    ' holds Dai or P, and the width column is blank without a rectangle.
                    mDamSanAnItem = New List(Of String) From {"", "", ks, "", "", "", "", $"{tangItem.TenTang}.0", If(x, "2", "1"), If(x, tangItem.FLS.Rectangle.Dai.ToString(_format_tinh_toan), p.ToString(_format_tinh_toan)), If(x, tangItem.FLS.Rectangle.Rong.ToString(_format_tinh_toan), ""), t_TD_Dam_San.ToString(_format_tinh_toan)}
                    listTT_Dam_San.Add(mDamSanAnItem)
                End If

                If tangItem.FLS.Floors IsNot Nothing Then
                    For Each item In tangItem.FLS.Floors
                        Dim hasDaiRong As Boolean = item.Rectangle IsNot Nothing AndAlso item.Rectangle.HasValue
                        Dim DS As Double
                        Dim ks As String

                        If hasDaiRong Then ' Get Rectangle
                            DS = item.Count * item.Rectangle.Dai * item.Rectangle.Rong
                            ks = $"{item.Name}: {item.Count}*{item.Rectangle.Dai.ToString(_format_tinh_toan)}*{item.Rectangle.Rong.ToString(_format_tinh_toan)} = {Draws.ToStr(DS, 2)}"
                        Else
                            ' Without a rectangle the floor item's own S is used. For example,
                            ' Count 3 and S 12.5 give 37.5, printed with up to four decimals.
                            DS = item.Count * item.S
                            ks = $"{item.Name}: {item.Count}*{item.S.ToString(_format_tinh_toan_d)} = {Draws.ToStr(DS, 2)}"
                        End If
                        DienTichDamSan += DS

                        Dim mu As New List(Of String) From {"", "", ks, "", "", "", "", item.Name, item.Count.ToString, If(hasDaiRong, item.Rectangle.Dai.ToString(_format_tinh_toan), item.S.ToString(_format_tinh_toan_d)), If(hasDaiRong, item.Rectangle.Rong.ToString(_format_tinh_toan), ""), ""}

                        listTT_Dam_San.Add(mu)
                    Next
                End If

            Next

            ' The amount is unit price times quantity. "#,###" prints nothing for a zero value, so
            ' an empty total shows blank price cells rather than "0".
            m_Dam_San.Add(Draws.ToStr(DienTichDamSan, 2))
            m_Dam_San.Add(DonGias(67).ToString("#,###"))
            m_Dam_San.Add((DonGias(67) * DienTichDamSan).ToString("#,###"))

            listTT.Add(m_Dam_San)
            listTT.AddRange(listTT_Dam_San)

            Dim kloai As String = "DẦM SÀN"
            ' Count - 5 keeps the first 7 of the 12 columns. For detail rows this joins into the
            ' formula text (or "name:" for floor headers). Those strings go to UpdateDM with the
            ' section total for DKL(67).
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(67), DienTichDamSan, kloai, listTT_Dam_San.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' dam + san comfloor : 68
        If DsTang.Any Then
            Dim m_Dam_San As New List(Of String) From {d.ToString, MaHieus(68), TenCongViecs(68), DonVis(68)}
            Dim listTT_Dam_San As New List(Of List(Of String))
            Dim DienTichDamSan As Double = 0

            d += 1
            For Each tangItem In DsTang
                Dim t_TD_Dam_San As Double = If(tangItem.OverrideThick.HasValue, tangItem.OverrideThick.Value, tangItem.FLS.Thickm)
                Dim mDamSanAnItem = New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                listTT_Dam_San.Add(mDamSanAnItem)

                If _usingFloorConcrete Then
                    Dim DS As Double
                    Dim ks As String
                    If tangItem.FLS.LTS IsNot Nothing AndAlso tangItem.FLS.LTS.Any() Then
                        Dim sS As String = "+"
                        ' Each LTS entry prints as Dai*Rong when it has a value, or else as its
                        ' curve area scaled by 0.001*0.001. The joined text is parenthesised only
                        ' for several entries, so the printed subtraction covers their whole sum.
                        Dim sSize As String = String.Join(sS, tangItem.FLS.LTS.Select(Function(x) If(x.HasValue, x.Dai.ToString(_format_tinh_toan) & "*" & x.Rong.ToString(_format_tinh_toan), (x.Curve.Area * 0.001 * 0.001).ToString(_format_tinh_toan_kl))))
                        If (tangItem.FLS.LTS.Count > 1) Then
                            sSize = "(" & sSize & ")"
                        End If
                        Dim S As Double = tangItem.FLS.LTS.Sum(Function(x) If(x.HasValue, x.Dai * x.Rong, x.Curve.Area * 0.001 * 0.001))
                        If tangItem.FLS.Rectangle IsNot Nothing AndAlso tangItem.FLS.Rectangle.HasValue Then
                            Dim Sa As Double = tangItem.FLS.Rectangle.Dai * tangItem.FLS.Rectangle.Rong
                            ' Example: a 10 by 6 outline (60) minus LTS areas 6 and 4.5 (10.5),
                            ' times 0.12, gives (60-10.5)*0.12 = 5.94.
                            Dim Sdam As Double = 1 * (Sa - S) * t_TD_Dam_San
                            DS = Sdam
                            ks = $"{tangItem.TenTang}: 1*({tangItem.FLS.Rectangle.Dai.ToString(_format_tinh_toan)}*{tangItem.FLS.Rectangle.Rong.ToString(_format_tinh_toan)}-{sSize})*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(Sdam, 2)}"
                        ElseIf tangItem.FLS.Curve IsNot Nothing Then
                            ' Without a rectangle the outline curve's area is scaled by
                            ' 0.001*0.001, so an area of 60,000,000 becomes 60.
                            Dim Sa As Double = tangItem.FLS.Curve.Area * 0.001 * 0.001
                            Dim Sdam As Double = 1 * (Sa - S) * t_TD_Dam_San
                            DS = Sdam
                            ks = $"{tangItem.TenTang}: 1*({Sa.ToString(_format_tinh_toan_kl)}-{sSize})*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(Sdam, 2)}"
                        Else
                            ' With neither a rectangle nor a curve the floor contributes 0, but
                            ' its row still appears with the note text.
                            DS = 0
                            ks = $"{tangItem.TenTang}: (không có boundary)"
                        End If
                    Else
                        If tangItem.FLS.Rectangle IsNot Nothing AndAlso tangItem.FLS.Rectangle.HasValue Then
                            Dim Sa As Double = tangItem.FLS.Rectangle.Dai * tangItem.FLS.Rectangle.Rong
                            Dim Sdam As Double = 1 * Sa * t_TD_Dam_San
                            DS = Sdam
                            ks = $"{tangItem.TenTang}: 1*{tangItem.FLS.Rectangle.Dai.ToString(_format_tinh_toan)}*{tangItem.FLS.Rectangle.Rong.ToString(_format_tinh_toan)}*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(Sdam, 2)}"
                        ElseIf tangItem.FLS.Curve IsNot Nothing Then
                            Dim Sa As Double = tangItem.FLS.Curve.Area * 0.001 * 0.001
                            Dim Sdam As Double = 1 * Sa * t_TD_Dam_San
                            DS = Sdam
                            ks = $"{tangItem.TenTang}: 1*{Sa.ToString(_format_tinh_toan_kl)}*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(Sdam, 2)}"
                        Else
                            DS = 0
                            ks = $"{tangItem.TenTang}: (không có boundary)"
                        End If
                    End If

                    DienTichDamSan += DS
                    ' Only one detail row per floor, with count "1" and the thickness. The length
                    ' and width columns stay blank because the value may come from a curve.
                    mDamSanAnItem = New List(Of String) From {"", "", ks, "", "", "", "", tangItem.TenTang, "1", "", "", t_TD_Dam_San.ToString(_format_tinh_toan)}
                    listTT_Dam_San.Add(mDamSanAnItem)
                Else
                    If tangItem.FLS.Floors IsNot Nothing Then
                        For Each Fl In tangItem.FLS.Floors
                            Dim hasDaiRong As Boolean = Fl.Rectangle IsNot Nothing AndAlso Fl.Rectangle.HasValue
                            ' S is computed from Fl.Curve for every floor item, even when the
                            ' rectangle is used. Each floor item therefore needs a non-null Curve
                            ' here.
                            Dim S As Double = Fl.Curve.Area * 0.001 * 0.001
                            Dim DS As Double
                            Dim ks As String
                            If hasDaiRong Then
                                ' Example: Count 2 with a 4 by 3 rectangle and thickness 0.12
                                ' gives 2*4*3*0.12 = 2.88.
                                DS = Fl.Count * Fl.Rectangle.Dai * Fl.Rectangle.Rong * t_TD_Dam_San
                                ks = $"{Fl.Name}: {Fl.Count}*{Fl.Rectangle.Dai.ToString(_format_tinh_toan)}*{Fl.Rectangle.Rong.ToString(_format_tinh_toan)}*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(DS, 2)}"
                                mDamSanAnItem = New List(Of String) From {"", "", ks, "", "", "", "", Fl.Name, Fl.Count.ToString, Fl.Rectangle.Dai.ToString(_format_tinh_toan), Fl.Rectangle.Rong.ToString(_format_tinh_toan), t_TD_Dam_San.ToString(_format_tinh_toan)}
                                listTT_Dam_San.Add(mDamSanAnItem)
                            Else
                                DS = Fl.Count * S * t_TD_Dam_San
                                ks = $"{Fl.Name}: {Fl.Count}*{S.ToString(_format_tinh_toan)}*{t_TD_Dam_San.ToString(_format_tinh_toan)} = {Draws.ToStr(DS, 2)}"
                                mDamSanAnItem = New List(Of String) From {"", "", ks, "", "", "", "", Fl.Name, Fl.Count.ToString, S.ToString(_format_tinh_toan), "", t_TD_Dam_San.ToString(_format_tinh_toan)}
                                listTT_Dam_San.Add(mDamSanAnItem)
                            End If
                            DienTichDamSan += DS
                        Next
                    End If
                End If
            Next

            m_Dam_San.Add(Draws.ToStr(DienTichDamSan, 2))
            m_Dam_San.Add(DonGias(68).ToString("#,###"))

            m_Dam_San.Add((DonGias(68) * DienTichDamSan).ToString("#,###"))

            listTT.Add(m_Dam_San)
            listTT.AddRange(listTT_Dam_San)

            Dim kloai As String = "DẦM SÀN"
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(68), DienTichDamSan, kloai, listTT_Dam_San.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' tim Dam_San theo thong ke than : 69
        If DsTang.Any Then
            Dim m_Dam_San As New List(Of String) From {d.ToString, MaHieus(69), TenCongViecs(69), DonVis(69)}
            Dim listTT_Dam_San As New List(Of List(Of String))
            Dim KhoiLuongThep As Double = 0

            d += 1
            For Each tangItem In DsTang
                Dim mDamSanAnItem As List(Of String)

                If tangItem.ThepSan IsNot Nothing AndAlso tangItem.ThepSan.Steels IsNot Nothing AndAlso tangItem.ThepSan.Steels.Any() Then
                    mDamSanAnItem = New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    Dim d10 As Double
                    d10 = Mat_Bang_Dam.DocBangTongHopThep.D10(tangItem.ThepSan.Steels)

                    Dim d18 As Double
                    d18 = Mat_Bang_Dam.DocBangTongHopThep.D18(tangItem.ThepSan.Steels)

                    Dim d18p As Double
                    d18p = Mat_Bang_Dam.DocBangTongHopThep.D18p(tangItem.ThepSan.Steels)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép d<=10: {Draws.ToStr(d10, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép 10<d<=18: {Draws.ToStr(d18, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép d>=18: {Draws.ToStr(d18p, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    ' The floor's three diameter groups are summed into the item total. Example:
                    ' 1.2 + 0.8 + 0.5 adds 2.5.
                    KhoiLuongThep += d10 + d18 + d18p
                End If
            Next

            m_Dam_San.Add(Draws.ToStr(KhoiLuongThep, 2))
            m_Dam_San.Add(DonGias(69).ToString("#,###"))

            m_Dam_San.Add((DonGias(69) * KhoiLuongThep).ToString("#,###"))

            listTT.Add(m_Dam_San)
            listTT.AddRange(listTT_Dam_San)

            Dim kloai As String = "DẦM SÀN"
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(69), KhoiLuongThep, kloai, listTT_Dam_San.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' He thong khung 2 : 64
        If DsTang.Any Then
            Dim m_Nhom_VK As New List(Of String) From {d.ToString, MaHieus(64), TenCongViecs(64), DonVis(64)}
            Dim listTT_Nhom_VK As New List(Of List(Of String))
            Dim dien_tich As Double = 0
            d += 1

            For Each tangItem As TangInfo In DsTang
                If tangItem.FLS.Beams IsNot Nothing AndAlso tangItem.FLS.Beams.Any Then
                    Dim m_DamSanItem = New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                    listTT_Nhom_VK.Add(m_DamSanItem)

                    ' Dam Chinh
                    For Each item In tangItem.FLS.Beams.OrderBy(Function(x) x.Name)
                        Dim thickm As Double = If(tangItem.OverrideThick.HasValue, tangItem.OverrideThick.Value, tangItem.FLS.Thickm)
                        Dim m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Name}:", "", "", "", "", "", "", "", "", ""}
                        listTT_Nhom_VK.Add(m_DamSanDamItem)
                        If item.Items.Count = 1 Then
                            Dim sLength As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(_format_tinh_toan)))
                            Dim L As Double = item.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001)

                            ' The height below the slab: 500 * 0.001 - 0.12 = 0.38.
                            Dim HVK = item.H * 0.001 - thickm
                            Dim S1 As Double = (item.Count * 2) * L * HVK
                            dien_tich += S1
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*2*{sLength}*{HVK.ToString(_format_tinh_toan)} = {Draws.ToStr(S1, 2)}", "", "", "", "", item.Name, (item.Count * 2).ToString, sLength, "", HVK.ToString(_format_tinh_toan)}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)

                            Dim HDam = item.B * 0.001
                            Dim S2 As Double = item.Count * L * HDam
                            dien_tich += S2
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*{sLength}*{HDam.ToString(_format_tinh_toan)} = {Draws.ToStr(S2, 2)}", "", "", "", "", item.Name, item.Count.ToString, sLength, HDam.ToString(_format_tinh_toan), ""}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)
                        ElseIf item.Items.Count > 1 Then
                            ' With several segments the value still uses the group's H and B times
                            ' the summed length. The segments' own H and B appear only in the
                            ' printed formula text.
                            Dim H = item.H * 0.001 - thickm
                            Dim B = item.B * 0.001
                            Dim sLength As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(_format_tinh_toan)))
                            Dim L As Double = item.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001)

                            Dim sLength2 As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(_format_tinh_toan) & "*" & (x.H * 0.001 - thickm).ToString(_format_tinh_toan)))
                            Dim S1 As Double = (item.Count * 2) * L * H
                            dien_tich += S1
                            ' For several segments the length column shows the summed L, not the
                            ' "+"-joined list used in the single-segment row.
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*2*({sLength2}) = {Draws.ToStr(S1, 2)}", "", "", "", "", item.Name, (item.Count * 2).ToString, L.ToString(_format_tinh_toan), "", H.ToString(_format_tinh_toan)}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)

                            Dim SBen As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(_format_tinh_toan) & "*" & (x.B * 0.001).ToString(_format_tinh_toan)))
                            Dim S2 As Double = item.Count * L * B
                            dien_tich += S2
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*({SBen}) = {Draws.ToStr(S2, 2)}", "", "", "", "", item.Name, item.Count.ToString, L.ToString(_format_tinh_toan), B.ToString(_format_tinh_toan), ""}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)
                        End If
                    Next

                End If
            Next

            m_Nhom_VK.Add(Draws.ToStr(dien_tich, 2))
            m_Nhom_VK.Add(DonGias(64).ToString("#,###"))
            m_Nhom_VK.Add((DonGias(64) * dien_tich).ToString("#,###"))

            listTT.Add(m_Nhom_VK)

            listTT.AddRange(listTT_Nhom_VK)
            Dim kloai As String = "DẦM SÀN"
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(64), dien_tich, kloai, listTT_Nhom_VK.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' He thong khung 2 : 65
        If DsTang.Any Then
            Dim m_Nhom_VK As New List(Of String) From {d.ToString, MaHieus(65), TenCongViecs(65), DonVis(65)}
            Dim listTT_Nhom_VK As New List(Of List(Of String))
            Dim dien_tich As Double = 0
            d += 1

            For Each tangItem As TangInfo In DsTang
                If tangItem.FLS.Beams IsNot Nothing AndAlso tangItem.FLS.Beams.Any Then
                    Dim m_DamSanItem = New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                    listTT_Nhom_VK.Add(m_DamSanItem)

                    ' Dam Chinh
                    For Each item In tangItem.FLS.Beams.OrderBy(Function(x) x.Name)
                        Dim thickChinh As Double = If(tangItem.OverrideThick.HasValue, tangItem.OverrideThick.Value, tangItem.FLS.Thickm)
                        Dim m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Name}:", "", "", "", "", "", "", "", "", ""}
                        listTT_Nhom_VK.Add(m_DamSanDamItem)
                        If item.Items.Count = 1 Then
                            Dim sLength As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001).ToString(_format_tinh_toan)))
                            Dim L As Double = item.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001)

                            Dim HDam = item.B * 0.001
                            ' The slab thickness is subtracted from the height only under the
                            ' floor-concrete flag. Otherwise the full beam height is used.
                            Dim HVK = If(_usingFloorConcrete, item.H * 0.001 - thickChinh, item.H * 0.001)
                            Dim S2 As Double = item.Count * L * HDam * HVK
                            dien_tich += S2
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*{sLength}*{HDam.ToString(_format_tinh_toan)}*{HVK.ToString(_format_tinh_toan)} = {Draws.ToStr(S2, 2)}", "", "", "", "", item.Name, item.Count.ToString, sLength, HDam.ToString(_format_tinh_toan), HVK.ToString(_format_tinh_toan)}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)
                        ElseIf item.Items.Count > 1 Then
                            Dim HDam = item.B * 0.001
                            Dim HVK = If(_usingFloorConcrete, item.H * 0.001 - thickChinh, item.H * 0.001)

                            Dim sLength As String = String.Join("+", item.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001).ToString(_format_tinh_toan)))
                            Dim L As Double = item.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001)

                            Dim S2 As Double = item.Count * L * HDam * HVK
                            dien_tich += S2
                            m_DamSanDamItem = New List(Of String) From {"", "", $"{item.Count}*({sLength})*{HDam.ToString(_format_tinh_toan)}*{HVK.ToString(_format_tinh_toan)} = {Draws.ToStr(S2, 2)}", "", "", "", "", item.Name, item.Count.ToString, L.ToString(_format_tinh_toan), HDam.ToString(_format_tinh_toan), HVK.ToString(_format_tinh_toan)}
                            listTT_Nhom_VK.Add(m_DamSanDamItem)
                        End If
                    Next

                End If
            Next

            m_Nhom_VK.Add(Draws.ToStr(dien_tich, 2))
            m_Nhom_VK.Add(DonGias(65).ToString("#,###"))
            m_Nhom_VK.Add((DonGias(65) * dien_tich).ToString("#,###"))

            listTT.Add(m_Nhom_VK)

            listTT.AddRange(listTT_Nhom_VK)
            Dim kloai As String = "DẦM SÀN"
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(65), dien_tich, kloai, listTT_Nhom_VK.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' Thep dam san
        If DsTang.Any Then
            Dim m_Dam_San As New List(Of String) From {d.ToString, MaHieus(66), TenCongViecs(66), DonVis(66)}
            Dim listTT_Dam_San As New List(Of List(Of String))
            Dim KhoiLuongThep As Double = 0

            d += 1
            For Each tangItem In DsTang
                Dim mDamSanAnItem As List(Of String)

                If tangItem.ThepDam IsNot Nothing AndAlso tangItem.ThepDam.Steels IsNot Nothing AndAlso tangItem.ThepDam.Steels.Any() Then
                    mDamSanAnItem = New List(Of String) From {"", "", $"{tangItem.TenTang}:", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    Dim d10 As Double
                    d10 = Mat_Bang_Dam.DocBangTongHopThep.D10(tangItem.ThepDam.Steels)

                    Dim d18 As Double
                    d18 = Mat_Bang_Dam.DocBangTongHopThep.D18(tangItem.ThepDam.Steels)

                    Dim d18p As Double
                    d18p = Mat_Bang_Dam.DocBangTongHopThep.D18p(tangItem.ThepDam.Steels)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép d<=10: {Draws.ToStr(d10, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép 10<d<=18: {Draws.ToStr(d18, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    mDamSanAnItem = New List(Of String) From {"", "", $"Thép d>=18: {Draws.ToStr(d18p, 2)}", "", "", "", "", "", "", "", "", ""}
                    listTT_Dam_San.Add(mDamSanAnItem)

                    KhoiLuongThep += d10 + d18 + d18p
                End If
            Next

            m_Dam_San.Add(Draws.ToStr(KhoiLuongThep, 2))
            m_Dam_San.Add(DonGias(66).ToString("#,###"))

            m_Dam_San.Add((DonGias(66) * KhoiLuongThep).ToString("#,###"))

            listTT.Add(m_Dam_San)
            listTT.AddRange(listTT_Dam_San)

            Dim kloai As String = "DẦM SÀN"
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(66), KhoiLuongThep, kloai, listTT_Dam_San.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList())
        End If

        ' The grand total comes from the whole listTT, header and detail rows included, through
        ' mdll_TKL.TinhTongCong. The TextBox is optional and is skipped when Nothing.
        Dim TongTien As Double = mdll_TKL.TinhTongCong(listTT)
        If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần Dầm Sàn là: " & TongTien.ToString("#,###") & " VNĐ"
        End If

        ' Hiển thị kết quả lên DataGrid
        If listTT.Count > 1 Then
            dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(listTT).DefaultView
        End If
    End Sub

End Class
