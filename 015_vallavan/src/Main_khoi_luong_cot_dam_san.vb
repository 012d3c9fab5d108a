' Builds a cost estimate for slabs, beams and columns from the floor panels held in the shared
' container Mat_Bang_Dam.MyCommands.thklcdswpf.Goals, and shows it in the Data123 grid. The KLD
' command opens a modal instance of this form. The import button collects every panel, warns about
' incomplete ones and calls Export. Export reloads the norm and price lists, fills the DKL items
' with quantities through DuToan.TaiFileDinhMuc.UpdateDM, and builds one table of summary and
' working rows. The .esp button serializes DKL and runs the import first when DKL is empty; the
' two Excel buttons read only the grid.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports System.IO
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public Class Main_khoi_luong_cot_dam_san

#Region "KLSan: khối lượng"
    ''' <summary>
    ''' Standard norm list; Export replaces it with DuToan.TaiFileDinhMuc.TaiFile(Nothing) on every
    ''' run, and it is then passed to the price calculation.
    ''' </summary>
    Dim DMS As New List(Of DuToan.DinhMuc) 'Định mức chuẩn
    ''' <summary>
    ''' Quantity items that Export fills and btn_Ex_Espro_Click serializes. Every region below
    ''' addresses them by fixed index, from 57 to 96.
    ''' </summary>
    Public DKL As New List(Of DuToan.DinhMuc) 'Định mức khối lượng
    ''' <summary>
    ''' Price list; Export replaces it from TaiFileGiaThang before prices are calculated.
    ''' </summary>
    Dim DGT As New List(Of DuToan.DinhMuc) 'Định mức giá thành
    Dim MBS As New List(Of Mat_Bang_Dam.KLSanWPF)

#End Region


    ''' <summary>
    ''' Registers KLD as an AutoCAD command. Each call builds a new form, so DKL starts empty for
    ''' every run of the command.
    ''' </summary>
    <CommandMethod("KLD")>
    Public Sub khoi_luong_cot_dam_san()

        Dim DT As New Main_khoi_luong_cot_dam_san
        ' Blocks until the user closes the form.
        Acad.ShowModalDialog(DT)

    End Sub
    ''' <summary>
    ''' Gathers every panel from the shared container and hands them to Export. Incomplete panels
    ''' are only reported, never dropped.
    ''' </summary>
    Sub btn_IP_Khoi_luong_Click(sender As Object, e As EventArgs) Handles btn_IP_Khoi_luong.Click

        Dim Force_full As Boolean = False

        Dim Children As New List(Of vallavan.Mat_Bang_Dam.KLSanWPF)
        Dim WPF_ERRORs As New List(Of vallavan.Mat_Bang_Dam.KLSanWPF)
        ' A panel whose FullValue is False goes into both lists: WPF_ERRORs feeds the warning and
        ' Children feeds the export.
        For Each wpf As vallavan.Mat_Bang_Dam.KLSanWPF In vallavan.Mat_Bang_Dam.MyCommands.thklcdswpf.Goals.Children
            If Not wpf.FullValue Then WPF_ERRORs.Add(wpf)
            Children.Add(wpf)
        Next
        ' Only a Yes answer continues; No and Cancel both leave without touching DKL or the grid.
        If WPF_ERRORs.Any() Then
            If MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf &
                      " - Sàn: " & String.Join(vbLf & " - Sàn: ", WPF_ERRORs.Select(Function(x) x.tbTenSan.Text)) & vbLf &
                      "Bạn có muốn tiếp tục hay không?",
                      "Chương trình Mặt bằng dầm",
                      MessageBoxButtons.YesNoCancel) <> DialogResult.Yes Then Exit Sub
        End If

        ' Export rebuilds DKL and the grid from scratch on every call.
        Export(Children, Force_full)
    End Sub
    ''' <summary>
    ''' Xuất ra file Espro
    ''' </summary>
    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        ' Fills DKL on demand. If the user declines the warning there, DKL stays empty and the
        ' written file holds an empty JSON array.
        If DKL.Count = 0 Then
            btn_IP_Khoi_luong_Click(Nothing, Nothing)
        End If

        Debug.Print(DKL.Count)

        ' Asks DuToan.Files.GetSavePath for a target path, keyed by this class's full name and
        ' "ExportPath", with a .esp filter. Nothing or an empty string means the user gave no
        ' path.
        Dim DMPath = DuToan.Files.GetSavePath(Me.GetType.FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)

        If DMPath Is Nothing OrElse DMPath = "" Then Exit Sub

        ' An existing file is deleted first, so the Exists test on the next line passes and the
        ' new file is written.
        If System.IO.File.Exists(DMPath) Then System.IO.File.Delete(DMPath)
        ' The whole DKL list, with the quantities, prices and working text that Export stored, is
        ' written as one JSON document using Newtonsoft defaults.
        If Not System.IO.File.Exists(DMPath) Then System.IO.File.WriteAllText(DMPath, JsonConvert.SerializeObject(DKL))
    End Sub


#Region "Export"
    ''' <summary>
    ''' Recomputes all quantities from wpfs into rows of strings. Each region adds a six-cell
    ''' summary row (code, name, unit, quantity, unit price, amount), then four-cell working rows
    ''' whose text sits in the second cell, and then passes the total to UpdateDM. Each region
    ''' resets DienGiais and Vao itself, and the last regions read results the earlier ones stored,
    ''' so regions cannot be reordered freely.
    ''' </summary>
    Public Sub Export(wpfs As List(Of Mat_Bang_Dam.KLSanWPF), forcefull As Boolean)

        ' The first row is the column header; the totaling loop skips it with Skip(1).
        Dim data As New List(Of List(Of String))
        Dim c As New List(Of String)
        c.Add("Mã hiệu")
        c.Add("Nội dung công việc")
        c.Add("Đơn vị")
        c.Add("Khối lượng")
        c.Add("Đơn giá")
        c.Add("Thành tiền")
        data.Add(c)


#Region "DinhMuc: Định mức"
        'Tải file giá thành Sở
        DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
        'DMS: Tải file từ Sở, DMS chuẩn lưu dữ liệu cơ sở theo sở
        DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
        'DKL: Tải file thông tin cơ bản của công trình, phần khối lượng lấy từ Sở, nhưng làm mặc định và chi tiết file ESPro.esp
        DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

        'Tính đơn giá
        Dim cpGT = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
        ' Each of the three rates is read from the VB application settings and falls back to the
        ' given default text when nothing is stored.
        Dim cpLN = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0") 'Bảng cấu hình lợi nhuận
        Dim cpVAT = GetSetting(GetType(DuToan.DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")
        ' Fills the unit prices of the DKL items from DMS and DGT using the three rates. Text that
        ' Maths.CDouble cannot parse becomes 0 for that rate.
        DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, Mat_Bang_Dam.Maths.CDouble(cpGT, 0), Mat_Bang_Dam.Maths.CDouble(cpLN, 0), Mat_Bang_Dam.Maths.CDouble(cpVAT, 0))

        'Lây đơn giá theo mã hiệu
        Dim DonGias = DKL.Select(Function(x) x.DonGia).ToList
        ' These lists are taken after Calculate and line up with DKL by position, so DonGias(i)
        ' belongs to DKL(i). Because later regions use indexes up to 96, DKL must hold at least 97
        ' items or indexing throws.
        Dim MaHieus = DKL.Select(Function(x) x.MaHieu).ToList
        Dim TenHangs = DKL.Select(Function(x) x.TenCongViec).ToList
        Dim DonVis = DKL.Select(Function(x) x.DonVi).ToList


#End Region
        ' Replaced at the start of each region, so every region's working rows start empty.
        Dim DienGiais As New List(Of List(Of String))
        ' Running quantity of the current region. Each region resets it to 0 and then adds one
        ' vao1 per shape.
        Dim Vao As Double = 0

        ' Clears every item's quantity before recomputing, so items that no region touches stay at
        ' 0.
        For Each tt In DKL
            tt.KhoiLuong = 0
        Next


        'Diện tích
        Dim MP = 0.2
        Dim SB = 1 - MP
        ' FMT always shows two decimals and at most three; FLT shows up to three and FCT up to
        ' four, for example 2.34567 gives "2.346" and "2.3457".
        Dim FMT = "0.00#" 'Format 0.00#
        Dim FLT As String = "0.###" 'Format của số lẻ
        Dim FCT As String = "0.####" 'Format của số lẻ

#Region "067:Ma Hieu"
        ' Summary row for item 67. Its quantity and working are later copied by several finishing
        ' items, so it must be computed before them.
        c = New List(Of String)
        c.Add(MaHieus(67))
        c.Add(TenHangs(67))
        c.Add(DonVis(67))

        DienGiais = New List(Of List(Of String))

        Vao = 0D
        For Each WPF In wpfs
            ' Slab thickness in metres; the beam regions compare it with beam heights in mm by
            ' multiplying it by 1000.
            Dim h As Double = WPF.FLS.Thickm

            ' A name-only working row opens each panel's block, so every panel appears even when
            ' it adds nothing.
            DienGiais.Add(New List(Of String) From {
                "",
                WPF.FLS.Name & ":",
                "",
                ""
            })

            Dim vao1 As Double = 0D
            ' Rectangular outline gives perimeter times thickness; Dai and Rong are used unscaled.
            ' For example, 6 by 4 with h 0.12 gives 2*(6+4)*0.12 = 2.4.
            If Not WPF.FLS.Rectangle Is Nothing AndAlso WPF.FLS.Rectangle.HasValue Then
                vao1 = 2 * (WPF.FLS.Rectangle.Dai + WPF.FLS.Rectangle.Rong) * h
                DienGiais.Add(New List(Of String) From {
                    "",
                    WPF.FLS.Name & ".0: " & 2 & "*(" & WPF.FLS.Rectangle.Dai.ToString(FLT) & "+" & WPF.FLS.Rectangle.Rong.ToString(FLT) & ")*" & h & " = " & vao1.ToString(FCT),
                    "",
                    ""
                })
            Else
                ' Otherwise the curve length is scaled by 0.001, multiplied by h, rounded through
                ' FLT text and parsed back with CDbl. A length of 20000 with h 0.12 gives 2.4, and
                ' a missing curve gives 0.
                vao1 = CDbl((0.001 * If(WPF.FLS.Curve Is Nothing, 0, Mat_Bang_Dam.Curves.Length(WPF.FLS.Curve)) * h).ToString(FLT))
                DienGiais.Add(New List(Of String) From {
                    "",
                    vao1.ToString(FCT) & " = " & vao1.ToString(FCT),
                    "",
                    ""
                })
            End If
            ' The outline's edge area is added before any opening.
            Vao = Vao + vao1
            'Lỗ
            For Each LT In WPF.FLS.LTS
                ' Each opening in LTS adds its own edge area in the same two ways as the outline.
                ' The label number is IndexOf plus one, so equal openings share a number.
                If LT.HasValue Then
                    vao1 = 2 * (LT.Dai + LT.Rong) * h
                    DienGiais.Add(New List(Of String) From {
                        "",
                        "LT." & (1 + WPF.FLS.LTS.IndexOf(LT)).ToString() & ": " & 2 & "*(" & LT.Dai.ToString(FLT) & "+" & LT.Rong.ToString(FLT) & ")*" & h & " = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                Else
                    ' The curve path requires LT.Curve only when not Nothing; otherwise the length
                    ' is 0, as for the outline.
                    vao1 = CDbl((0.001 * If(LT.Curve Is Nothing, 0, Mat_Bang_Dam.Curves.Length(LT.Curve)) * h).ToString(FLT))
                    DienGiais.Add(New List(Of String) From {
                        "",
                        vao1.ToString(FCT) & ") = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                End If
                ' Openings add to the total; nothing is subtracted here.
                Vao = Vao + vao1
            Next
            ' Floor pieces add Count times plan area with no thickness factor, for example Count 2
            ' of 3 by 1.5 gives 9.
            For Each LT In WPF.FLS.Floors
                If Not LT.Rectangle Is Nothing AndAlso LT.Rectangle.HasValue Then
                    vao1 = LT.Count * (LT.Rectangle.Dai * LT.Rectangle.Rong)
                    DienGiais.Add(New List(Of String) From {
                    "",
                    LT.Name & ": " & LT.Count & "*(" & LT.Rectangle.Dai.ToString(FLT) & "*" & LT.Rectangle.Rong.ToString(FLT) & ") = " & vao1.ToString(FCT),
                    "",
                    ""
                })
                Else
                    ' Without a valued rectangle, LT.Curve must be set. Its area is scaled by
                    ' 0.000001, the square of the 0.001 length factor.
                    vao1 = LT.Count * (1 * 0.000001 * LT.Curve.Area)
                    DienGiais.Add(New List(Of String) From {
                        "",
                    LT.Name & ": " & LT.Count & "*" & (0.000001 * LT.Curve.Area).ToString(FCT) & " = " & (LT.Count * 0.001 * 0.001 * LT.Curve.Area).ToString(FCT),
                    "",
                    ""
                })
                End If
                ' Pieces of all panels add into the single total for item 67.
                Vao = Vao + vao1
            Next
        Next

        '-----------------------------------
        'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(67).ToString("#,###"))
        ' Amount is unit price times quantity. Under "#,###" a zero amount becomes an empty
        ' string, which the final totaling loop skips.
        c.Add((DonGias(67) * Vao).ToString("#,###"))
        ' The summary row goes in before its working rows so the grid reads as a heading followed
        ' by details.
        data.Add(c)

        ' Working rows follow the summary row in the grid.
        data.AddRange(DienGiais)

        ' Stores the total and the working in DKL(67) under the given section label, with each
        ' four-cell row joined into one string.
        DuToan.TaiFileDinhMuc.UpdateDM(
                DKL(67),
                Vao,
                "PHẦN SÀN",
                DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "068:Ma Hieu"
        ' Summary row for item 68, computed one of two ways depending on the UsingFloorConcrete
        ' setting.
        c = New List(Of String)
        c.Add(MaHieus(68))
        c.Add(TenHangs(68))
        c.Add(DonVis(68))


        DienGiais = New List(Of List(Of String))

        Vao = 0
        ' Read from the VB settings with default "Yes". When true, volume comes from the panel
        ' outline minus its openings; when false, from the Floors pieces.
        Dim UsingFloorConcrete = Mat_Bang_Dam.StringExtensions.IsTrue(GetSetting("MBD", "XTL_VALLAVAN", "UsingFloorConcrete", "Yes"))
        For Each WPF In wpfs
            Dim h As Double = WPF.FLS.Thickm

            DienGiais.Add(New List(Of String) From {
                "",
                WPF.FLS.Name & ":",
                "",
                ""
            })

            Dim vao1 As Double = 0D

            ' Both branches multiply by the panel thickness h, so a panel with thickness 0 adds
            ' nothing.
            If UsingFloorConcrete Then
                'Khối lượng BTCT= khối lượng nguyên khối - khối lượng bê tông
                If Not WPF.FLS Is Nothing AndAlso Not WPF.FLS.Curve Is Nothing Then
                    ' Outline area minus the openings' curve areas, in mm² scaled by 0.000001,
                    ' times h. For example 24e6 minus 2e6 with h 0.12 gives 22*0.12 = 2.64. Every
                    ' opening's Curve must be set, including rectangular ones.
                    vao1 = ((WPF.FLS.Curve.Area * 0.001 * 0.001) - WPF.FLS.LTS.Sum(Function(x) x.Curve.Area * 0.001 * 0.001)) * h
                Else
                    vao1 = 0
                End If
                ' The working text lists each opening as Dai*Rong when it has a value, or
                ' otherwise as its curve area in FMT.
                If WPF.FLS.LTS.Any() Then
                    Dim str As String = ""
                    '------------------------
                    str = String.Join("+", WPF.FLS.LTS.Select(Function(x) If(x.HasValue,
                                              x.Dai.ToString(FLT) & "*" & x.Rong.ToString(FLT),
                                              (x.Curve.Area * 0.001 * 0.001).ToString(FMT))))
                    ' Brackets are added when there are several openings, so the minus in the text
                    ' covers their whole sum, as in "24 - (2+1.5)".
                    If WPF.FLS.LTS.Count > 1 Then str = "(" & str & ")"
                    ' The outline is shown by its dimensions when available, otherwise by curve
                    ' area. When neither exists, no row is written, but vao1 is still added.
                    If Not WPF.FLS.Rectangle Is Nothing AndAlso WPF.FLS.Rectangle.HasValue Then
                        DienGiais.Add(New List(Of String) From {
                            "",
                            WPF.FLS.Name & ":" & 1 & "*(" & WPF.FLS.Rectangle.Dai.ToString(FLT) & "*" & WPF.FLS.Rectangle.Rong.ToString(FLT) & " - " & str & ")*" & h.ToString() & " = " & vao1.ToString(FCT),
                            "",
                            ""
                        })
                    Else
                        If Not WPF.FLS.Curve Is Nothing Then
                            DienGiais.Add(New List(Of String) From {
                                "",
                                WPF.FLS.Name & ":" & 1 & "*(" & (0.000001 * WPF.FLS.Curve.Area).ToString(FLT) & " - " & str & ")*" & h.ToString() & " = " & vao1.ToString(FCT),
                                "",
                                ""
                            })
                        End If
                    End If
                Else
                    ' Without openings the text is just the outline area times thickness.
                    If Not WPF.FLS.Rectangle Is Nothing AndAlso WPF.FLS.Rectangle.HasValue Then
                        DienGiais.Add(New List(Of String) From {
                            "",
                            WPF.FLS.Name & ":" & 1 & "*(" & WPF.FLS.Rectangle.Dai.ToString(FLT) & "*" & WPF.FLS.Rectangle.Rong.ToString(FLT) & ")*" & h.ToString() & " = " & vao1.ToString(FCT),
                            "",
                            ""
                        })
                    Else
                        If Not WPF.FLS.Curve Is Nothing Then
                            DienGiais.Add(New List(Of String) From {
                                "",
                                WPF.FLS.Name & ":" & 1 & "*(" & (0.000001 * WPF.FLS.Curve.Area).ToString(FLT) & ")*" & h.ToString() & " = " & vao1.ToString(FCT),
                                "",
                                ""
                            })
                        End If
                    End If
                End If
                '---------------------------
                Vao = Vao + vao1
            Else
                ' Each floor piece adds Count times area times h, for example Count 2 of 3 by 1.5
                ' with h 0.12 gives 1.08.
                For Each LT In WPF.FLS.Floors
                    If Not LT.Rectangle Is Nothing AndAlso LT.Rectangle.HasValue Then
                        vao1 = LT.Count * LT.Rectangle.Dai * LT.Rectangle.Rong * h
                        DienGiais.Add(New List(Of String) From {
                            "",
                            LT.Count & "*" & LT.Rectangle.Dai.ToString(FLT) & "*" & LT.Rectangle.Rong.ToString(FLT) & "*" & h & " = " & vao1.ToString(FCT),
                            "",
                            ""
                        })
                    Else
                        ' This path requires LT.Curve to be set.
                        vao1 = LT.Count * (0.000001 * LT.Curve.Area) * h
                        DienGiais.Add(New List(Of String) From {
                            "",
                            LT.Count & "*" & (LT.Curve.Area * 0.001 * 0.001).ToString(FLT) & "*" & h & " = " & vao1.ToString(FCT),
                            "",
                            ""
                        })
                    End If
                    ' The total sums pieces across all panels.
                    Vao = Vao + vao1
                Next
            End If
        Next

        '-----------------------------------
        'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(68).ToString("#,###"))
        c.Add((DonGias(68) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)
        '-----------------------------------
        'Đấy vào bảng dự toán
        DuToan.TaiFileDinhMuc.UpdateDM(
                DKL(68),
                Vao,
                "PHẦN SÀN",
                DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "069:Thép sàn"
        ' Summary row for item 69. Its quantity is the sum of the three diameter bands returned by
        ' DocBangTongHopThep for each panel.
        c = New List(Of String)
        c.Add(MaHieus(69))
        c.Add(TenHangs(69))
        c.Add(DonVis(69))

        DienGiais = New List(Of List(Of String))
        Vao = 0
        'Thép
        For Each WPF In wpfs

            ' A panel without ThepSan gets a new empty record, so it adds nothing. An existing
            ' record with Nothing for Steels gets an empty list assigned on the panel's own
            ' object.
            Dim ThepSan As Mat_Bang_Dam.CauKienInfor = If(WPF.ThepSan, New Mat_Bang_Dam.CauKienInfor)
            If ThepSan.Steels Is Nothing Then ThepSan.Steels = New List(Of Mat_Bang_Dam.SteelInfor)

            DienGiais.Add(New List(Of String) From {
                "",
                "Thép sàn " & WPF.FLS.Name,
                "",
                ""
            })
            ' The working shows each band separately, while the total sums all three bands.
            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính d<=10: " & Mat_Bang_Dam.DocBangTongHopThep.D10(ThepSan.Steels).ToString("0.0#"),
                "",
                ""
            })

            ' Each band helper is called twice per panel, once for the total and once for the
            ' text, so it must return the same value for the same list.
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D10(ThepSan.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18(ThepSan.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepSan.Steels)

            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính 10<=d<=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18(ThepSan.Steels).ToString("0.0#"),
                "",
                ""
            })
            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính d>=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepSan.Steels).ToString("0.0#"),
                "",
                ""
            })
        Next

        '-----------------------------------
        'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(69).ToString("#,###"))
        c.Add((DonGias(69) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)
        '-----------------------------------
        'Đấy vào bảng dự toán
        DuToan.TaiFileDinhMuc.UpdateDM(
                DKL(69),
                Vao,
                "PHẦN SÀN",
                DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "064:Ván khuôn dầm"
        ' Summary row for item 64, beam formwork. Its quantity and working are later copied by
        ' finishing items 89, 94 and 96.
        c = New List(Of String)
        c.Add(MaHieus(64))
        c.Add(TenHangs(64))
        c.Add(DonVis(64))


        DienGiais = New List(Of List(Of String))

        Vao = 0
        For Each WPF In wpfs
            ' h is subtracted from beam height because the side formwork stops at the slab
            ' underside.
            Dim h As Double = WPF.FLS.Thickm

            DienGiais.Add(New List(Of String) From {
                    "",
                    WPF.FLS.Name & ":",
                    "",
                    ""
                })

            Dim vao1 As Double = 0D

            ' Beams are ordered by Name so the working lists them in a stable order.
            For Each bm In WPF.FLS.Beams.OrderBy(Function(x) x.Name)
                DienGiais.Add(New List(Of String) From {
                    "",
                    bm.Name & ": ",
                    "",
                    ""
                })
                ' With one segment, two sides use the beam's own H and the bottom uses its B. For
                ' example Count 1, length 6000, H 500, h 0.12 gives 2*6*0.38 = 4.56 for the sides
                ' and 6*0.2 = 1.2 for the bottom.
                If bm.Items.Count = 1 Then
                    vao1 = 2 * bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001) * (bm.H * 0.001 - h)
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*2*" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(FLT))) & "*(" & bm.H * 0.001 & "-" & h & ") = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                    ' Sides and bottom are added separately, each with its own working row.
                    Vao = Vao + vao1

                    vao1 = bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001) * bm.B * 0.001
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(FLT))) & "*" & bm.B * 0.001 & " = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                    Vao = Vao + vao1
                ElseIf bm.Items.Count > 1 Then
                    ' With several segments, each one uses its own H and B. Beams with no items
                    ' add only their name row.
                    vao1 = 2 * bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001 * (0.001 * x.H - h))
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*2*(" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(FLT) & "*" & (x.H * 0.001 - WPF.FLS.Thickm).ToString(FLT))) & ") = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                    Vao = Vao + vao1

                    ' Bottom area sums each segment's length times its own width.
                    vao1 = bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001 * x.B * 0.001)
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*(" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.CurveVK) * 0.001).ToString(FLT) & "*" & x.B * 0.001)) & ") = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                    Vao = Vao + vao1
                End If
            Next
        Next

        '-----------------------------------
        'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add((DonGias(64)).ToString("#,###"))
        ' The amount uses the unit price from the same index as the quantity.
        c.Add((DonGias(64) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)
        '-----------------------------------
        'Đấy vào bảng dự toán
        DuToan.TaiFileDinhMuc.UpdateDM(
                DKL(64),
                Vao,
                "PHẦN DẦM",
                DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "065:Bê tông dầm"
        ' Summary row for item 65, beam concrete.
        c = New List(Of String)
        c.Add(MaHieus(65))
        c.Add(TenHangs(65))
        c.Add(DonVis(65))

        DienGiais = New List(Of List(Of String))
        Vao = 0

        For Each WPF In wpfs
            ' Used here only for the working header; the depth below reads Thickm directly.
            Dim h As Double = WPF.FLS.Thickm

            DienGiais.Add(New List(Of String) From {
                "",
                WPF.FLS.Name & ":",
                "",
                ""
            })

            Dim vao1 As Double = 0D

            ' Same name ordering as the formwork region, so both workings list beams alike.
            For Each bm In WPF.FLS.Beams.OrderBy(Function(x) x.Name)
                DienGiais.Add(New List(Of String) From {
                    "",
                    bm.Name & ": ",
                    "",
                    ""
                })
                ' When UsingFloorConcrete is on, the slab volume already covers the full outline,
                ' so the slab thickness (converted to mm) is taken off the beam height. For
                ' example H 500 with Thickm 0.12 gives 0.38; with the setting off it gives 0.5.
                Dim chieu_cao_dam As Double = If(UsingFloorConcrete, (bm.H - WPF.FLS.Thickm * 1000) * 0.001, bm.H * 0.001)
                If bm.Items.Count = 1 Then
                    ' With one segment the volume is Count times the sum of length times each
                    ' segment's B, times the shared depth.
                    vao1 = bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001 * x.B * 0.001) * chieu_cao_dam
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001).ToString(FLT))) & "*" & (bm.B * 0.001).ToString() & "*" & chieu_cao_dam & " = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                ElseIf bm.Items.Count > 1 Then
                    ' With several segments each segment applies the same thickness rule to its
                    ' own H.
                    vao1 = bm.Count * bm.Items.Sum(Function(x) Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001 * x.B * 0.001 * If(UsingFloorConcrete, x.H - WPF.FLS.Thickm * 1000, x.H) * 0.001)
                    DienGiais.Add(New List(Of String) From {
                        "",
                        bm.Count & "*(" & String.Join("+", bm.Items.Select(Function(x) (Mat_Bang_Dam.Curves.Length(x.Curve) * 0.001).ToString(FLT) & "*" & (x.B * 0.001).ToString() & "*" & If(UsingFloorConcrete, x.H - WPF.FLS.Thickm * 1000, x.H) * 0.001)) & ") = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                End If
                Vao = Vao + vao1
            Next
        Next
        '-----------------------------------
        'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add((DonGias(65)).ToString("#,###"))
        c.Add((DonGias(65) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)
        '-----------------------------------
        'Đấy vào bảng dự toán
        DuToan.TaiFileDinhMuc.UpdateDM(
            DKL(65),
            Vao,
            "PHẦN DẦM",
            DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "066:Thép dầm"
        ' Summary row for item 66, beam steel, built the same way as the slab steel from each
        ' panel's ThepDam.
        c = New List(Of String)
        c.Add(MaHieus(66))
        c.Add(TenHangs(66))
        c.Add(DonVis(66))

        Vao = 0
        DienGiais = New List(Of List(Of String))


        For Each WPF In wpfs

            ' A missing ThepDam adds nothing. A Nothing Steels list is replaced on the panel's own
            ' record.
            Dim ThepDam As Mat_Bang_Dam.CauKienInfor = If(WPF.ThepDam, New Mat_Bang_Dam.CauKienInfor)
            If ThepDam.Steels Is Nothing Then ThepDam.Steels = New List(Of Mat_Bang_Dam.SteelInfor)

            DienGiais.Add(New List(Of String) From {
                "",
                "Thép Dầm sàn " & WPF.FLS.Name,
                "",
                ""
            })
            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính d<=10: " & Mat_Bang_Dam.DocBangTongHopThep.D10(ThepDam.Steels).ToString("0.0#"),
                "",
                ""
            })

            ' All three bands count toward the total, and each is also listed in the working rows.
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D10(ThepDam.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18(ThepDam.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepDam.Steels)

            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính 10<=d<=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18(ThepDam.Steels).ToString("0.0#"),
                "",
                ""
            })
            DienGiais.Add(New List(Of String) From {
                "",
                "Thép đường kính d>=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepDam.Steels).ToString("0.0#"),
                "",
                ""
            })
        Next

        '    'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(66).ToString("#,###"))
        c.Add((DonGias(66) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(
            DKL(66),
            Vao,
            "PHẦN DẦM",
            DienGiais.Select(Function(x) String.Join("", x)).ToList)

#End Region

#Region "057:Ván khuôn cột"
        ' Summary row for item 57, column formwork, taken from every panel's Columns.
        c = New List(Of String)
        c.Add(MaHieus(57))
        c.Add(TenHangs(57))
        c.Add(DonVis(57))

        DienGiais = New List(Of List(Of String))

        Vao = 0
        ' Column formwork uses no slab thickness; height comes from the column itself or from the
        ' panel's text box.
        For Each WPF In wpfs
            DienGiais.Add(New List(Of String) From {
                "",
                WPF.FLS.Name & ":",
                "",
                ""
            })

            Dim vao1 As Double = 0D
            Dim chieu_cao As Double

            'Vào bảng
            For Each dl In WPF.FLS.Columns.OrderBy(Function(x) x.Name)
                ' When cCaoCot is checked, the typed height is used. A value below 10 is taken as
                ' metres and turned into mm, since it is scaled by 0.001 below, and text that does
                ' not parse gives 0.
                chieu_cao = dl.Height
                ' For example, a typed 3.3 becomes 3300 and a typed 3300 stays 3300.
                If WPF.cCaoCot.IsChecked Then chieu_cao = If(Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0) < 10, Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0) * 1000, Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0))
                ' A circular column uses B as the diameter and 3.14 for pi:
                ' Count*2*3.14*(B/2)*height. B 400 with height 3000 gives 2*3.14*0.2*3 = 3.768.
                If dl.Circle Then
                    vao1 = dl.Count * 2 * 3.14 * (dl.B * 0.001) / 2 * chieu_cao * 0.001
                    DienGiais.Add(New List(Of String) From {
                        "",
                        dl.Name & ": " & dl.Count & "*" & 2 & "*3.14*" & dl.B * 0.001 * (1 / 2) & "*" & (chieu_cao * 0.001).ToString & " = " & vao1,
                        "",
                        ""
                    })
                Else
                    ' A rectangular column gives perimeter times height, for example 300 by 400
                    ' with height 3000 gives 2*0.7*3 = 4.2.
                    vao1 = dl.Count * 2 * (dl.B * 0.001 + dl.H * 0.001) * chieu_cao * 0.001
                    DienGiais.Add(New List(Of String) From {
                        "",
                        dl.Name & ": " & dl.Count & "*" & 2 & "*(" & dl.B * 0.001 & "+" & dl.H * 0.001 & ")*" & (chieu_cao * 0.001).ToString & " = " & vao1,
                        "",
                        ""
                    })
                End If
                ' Each column adds into the item's single total across panels.
                Vao = Vao + vao1
            Next

        Next


        '    'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(57).ToString("#,###"))
        c.Add((DonGias(57) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(
            DKL(57),
            Vao,
            "PHẦN CỘT",
            DienGiais.Select(Function(x) String.Join("", x)).ToList)

#End Region

#Region "058:Bê tông cột"
        ' Summary row for item 58, column concrete, using the same height rule as the formwork
        ' region.
        c = New List(Of String)
        c.Add(MaHieus(58))
        c.Add(TenHangs(58))
        c.Add(DonVis(58))

        DienGiais = New List(Of List(Of String))

        Vao = 0
        For Each WPF In wpfs
            DienGiais.Add(New List(Of String) From {
                "",
                WPF.FLS.Name & ":",
                "",
                ""
            })

            Dim vao1 As Double = 0D
            Dim chieu_cao As Double

            For Each dl In WPF.FLS.Columns.OrderBy(Function(x) x.Name)
                chieu_cao = dl.Height
                ' This must match the height rule in the formwork region so the two items describe
                ' the same columns.
                If WPF.cCaoCot.IsChecked Then chieu_cao = If(Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0) < 10, Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0) * 1000, Mat_Bang_Dam.Maths.CDouble(WPF.tbChieuCaoCot.Text, 0))
                If dl.Circle Then
                    ' A circular column gives area 3.14*(B/2)² times height. B 400 with height
                    ' 3000 gives 3.14*0.2*0.2*3 = 0.3768.
                    vao1 = dl.Count * 3.14 * (dl.B * 0.001) / 2 * (dl.B * 0.001) / 2 * chieu_cao * 0.001
                    DienGiais.Add(New List(Of String) From {
                        "",
                        dl.Name & ": " & dl.Count & "*3.14*" & dl.B * 0.001 / 2 & "*" & dl.B * 0.001 / 2 & "*" & chieu_cao * 0.001 & " = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                Else
                    ' A rectangular column gives B times H times height, all scaled from mm.
                    vao1 = dl.Count * dl.B * 0.001 * dl.H * 0.001 * chieu_cao * 0.001
                    DienGiais.Add(New List(Of String) From {
                        "",
                        dl.Name & ": " & dl.Count & "*(" & dl.B * 0.001 & "*" & dl.H * 0.001 & ")*" & chieu_cao * 0.001 & " = " & vao1.ToString(FCT),
                        "",
                        ""
                    })
                End If
                Vao = Vao + vao1
            Next
        Next

        '    'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(58).ToString("#,###"))
        c.Add((DonGias(58) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(
            DKL(58),
            Vao,
            "PHẦN CỘT",
            DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region

#Region "059:Thép cột"
        ' Summary row for item 59, column steel, built from each panel's ThepCot.
        c = New List(Of String)
        c.Add(MaHieus(59))
        c.Add(TenHangs(59))
        c.Add(DonVis(59))

        DienGiais = New List(Of List(Of String))

        Vao = 0
        For Each WPF In wpfs

            ' A missing ThepCot record adds nothing to the total.
            Dim ThepCot As Mat_Bang_Dam.CauKienInfor = If(WPF.ThepCot, New Mat_Bang_Dam.CauKienInfor)
            If ThepCot.Steels Is Nothing Then ThepCot.Steels = New List(Of Mat_Bang_Dam.SteelInfor)

            DienGiais.Add(New List(Of String) From {
                         "",
                         "Thép Cột sàn " & WPF.FLS.Name,
                         "",
                         ""
                     })
            DienGiais.Add(New List(Of String) From {
                         "",
                         "Thép đường kính d<=10: " & Mat_Bang_Dam.DocBangTongHopThep.D10(ThepCot.Steels).ToString("0.0#"),
                         "",
                         ""
                     })

            ' All three bands count toward the total.
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D10(ThepCot.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18(ThepCot.Steels)
            Vao += Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepCot.Steels)

            DienGiais.Add(New List(Of String) From {
                         "",
                         "Thép đường kính 10<=d<=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18(ThepCot.Steels).ToString("0.0#"),
                         "",
                         ""
                     })
            DienGiais.Add(New List(Of String) From {
                         "",
                         "Thép đường kính d>=18: " & Mat_Bang_Dam.DocBangTongHopThep.D18p(ThepCot.Steels).ToString("0.0#"),
                         "",
                         ""
                     })

        Next

        '    'THÊm công vào cuối dong hàng
        c.Add((Draws.ToStr(Vao, 2)))
        '-----------------------------------
        c.Add(DonGias(59).ToString("#,###"))
        c.Add((DonGias(59) * Vao).ToString("#,###"))
        data.Add(c)

        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(
            DKL(59),
            Vao,
            "PHẦN CỘT",
            DienGiais.Select(Function(x) String.Join("", x)).ToList)
#End Region


#Region "088:Tran"
        ' Item 88 does no measuring. It takes the quantity and working lines that DKL(67) holds
        ' after its UpdateDM call; if nothing set them, the reset leaves them at zero.
        Dim c1 As New List(Of String)
        c1.Add(MaHieus(88))
        c1.Add(TenHangs(88))
        c1.Add(DonVis(88))

        ' Each stored working line is turned back into a four-cell row with the text in the second
        ' cell.
        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))

        c1.Add(DonGias(88).ToString("#,###"))
        c1.Add((DonGias(88) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        ' The stored working lines of DKL(67) are passed on as they are.
        DuToan.TaiFileDinhMuc.UpdateDM(DKL(88), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "089:Tran"
        ' Item 89 mirrors item 64 instead of 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(89))
        c1.Add(TenHangs(89))
        c1.Add(DonVis(89))

        DienGiais = (From x In DKL(64).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(64).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))

        c1.Add(DonGias(89).ToString("#,###"))
        c1.Add((DonGias(89) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(89), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(64).DienGiai)
#End Region

#Region "090:Tran"
        ' Item 90 mirrors item 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(90))
        c1.Add(TenHangs(90))
        c1.Add(DonVis(90))

        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))


        c1.Add(DonGias(90).ToString("#,###"))
        c1.Add((DonGias(90) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(90), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "091:Tran dầm"
        ' Item 91 mirrors item 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(91))
        c1.Add(TenHangs(91))
        c1.Add(DonVis(91))

        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))


        c1.Add(DonGias(91).ToString("#,###"))
        c1.Add((DonGias(91) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(91), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "092:Tran dầm"
        ' Item 92 mirrors item 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(92))
        c1.Add(TenHangs(92))
        c1.Add(DonVis(92))

        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))


        c1.Add(DonGias(92).ToString("#,###"))
        c1.Add((DonGias(92) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(92), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "093:Tran dâm"
        ' Item 93 mirrors item 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(93))
        c1.Add(TenHangs(93))
        c1.Add(DonVis(93))

        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))


        c1.Add(DonGias(93).ToString("#,###"))
        c1.Add((DonGias(93) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(93), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "094:Tran dâm"
        ' Item 94 mirrors item 64.
        c1 = New List(Of String)
        c1.Add(MaHieus(94))
        c1.Add(TenHangs(94))
        c1.Add(DonVis(94))

        DienGiais = (From x In DKL(64).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(64).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))

        c1.Add(DonGias(94).ToString("#,###"))
        c1.Add((DonGias(94) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(94), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(64).DienGiai)

#End Region


#Region "095:Tran dâm"
        ' Item 95 mirrors item 67.
        c1 = New List(Of String)
        c1.Add(MaHieus(95))
        c1.Add(TenHangs(95))
        c1.Add(DonVis(95))

        DienGiais = (From x In DKL(67).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(67).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))

        c1.Add(DonGias(95).ToString("#,###"))
        c1.Add((DonGias(95) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(95), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(67).DienGiai)
#End Region


#Region "096:Tran dâm"
        ' Item 96 mirrors item 64.
        c1 = New List(Of String)
        c1.Add(MaHieus(96))
        c1.Add(TenHangs(96))
        c1.Add(DonVis(96))

        DienGiais = (From x In DKL(64).DienGiai Select New List(Of String) From {"", x, "", ""}).ToList
        Vao = DKL(64).KhoiLuong
        c1.Add((Draws.ToStr(Vao, 2)))

        c1.Add(DonGias(96).ToString("#,###"))
        c1.Add((DonGias(96) * Vao).ToString("#,###"))

        data.Add(c1)
        data.AddRange(DienGiais)

        DuToan.TaiFileDinhMuc.UpdateDM(DKL(96), Vao, "HOÀN THIỆN PHẦN TRẦN", DKL(64).DienGiai)
#End Region
        '-----------------------------------


        Dim pt As Double = 0

        'ignore first row if data found
        For Each dr In data.Skip(1)
            'Thanh_tien 
            If dr.Count >= 6 AndAlso Not dr(5) = "" Then pt = pt + CDbl(dr(5))
        Next

        ' The total adds the amount cell of six-cell summary rows only, since working rows have
        ' four cells. CDbl parses the "#,###" text back using the current culture's group
        ' separator.
        txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & pt.ToString("#,###") & " VNĐ"

        ' The header alone would leave the grid as it was.
        If data.Count > 1 Then
            ' Old rows are cleared first. Rows.Add fills cells in order, so four-cell rows leave
            ' the last two columns blank.
            Data123.Rows.Clear()
            For Each d In data
                Data123.Rows.Add(d.ToArray)
            Next
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Excel export requires the check in Active_main. If it fails, that form is shown and nothing
    ''' is exported.
    ''' </summary>
    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click

        Dim at_main As New Active_main

        If Not at_main.Kiem_Tra_Ban_Quyen99() Then
            Acad.ShowModalDialog(at_main)
            Exit Sub
        End If

        ' The grid's current contents are exported, so Export must have run for the output to hold
        ' data.
        mdl_dung_chung_du_toan.Xuat_tl_excel_ok(Data123)
    End Sub

    ''' <summary>
    ''' Copies the grid as tab-separated text that pastes into a spreadsheet as cells.
    ''' </summary>
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click

        Dim at_main As New Active_main

        If Not at_main.Kiem_Tra_Ban_Quyen99() Then
            Acad.ShowModalDialog(at_main)
            Exit Sub
        End If

        ' Nothing is copied and no message is shown when the grid is empty.
        If Data123.Rows.Count = 0 Then Exit Sub

        Dim data As New List(Of String)

        For Each row As DataGridViewRow In Data123.Rows
            Dim str = New List(Of String)

            For Each cell As DataGridViewCell In row.Cells
                ' Empty cells become empty strings so every column keeps its position in the line.
                str.Add(If(cell.Value Is Nothing, "", cell.Value.ToString))
            Next

            ' Cells of a row are joined by tabs.
            data.Add(String.Join(vbTab, str))
        Next

        ' Rows are joined by a bare line feed and placed on the clipboard as text.
        System.Windows.Clipboard.SetText(String.Join(vbLf, data))
        System.Windows.MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")

    End Sub
End Class
