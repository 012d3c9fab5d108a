' Produces bills of quantities for lintels drawn as polylines that carry MELRONIA_VALLAVAN
' extended data. Both routines prompt for a selection and order the curves left to right, then top
' to bottom. They wrap each curve in LanhTo_info and merge curves whose key dimensions match into
' one entry with a Count and a collection of its curves. tong_hop_kl_LT loads the norm, price and
' quantity lists into the module fields and prices three entries chosen by position. It then fills
' a DataGridView and a total string, and passes each quantity to UpdateDM. Lay_Khoi_luong_lanhto
' instead derives formwork, concrete, steel and plaster quantities from the raw dimensions, labels
' each curve in the drawing and returns the rows.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Public Module THONGKELANHTO_VALLAVAN
    ''' <summary>
    ''' Norm list, reloaded by TaiFile on every tong_hop_kl_LT call and passed both to
    ''' TaiFileKhoiLuongDemo and to Calculate.
    ''' </summary>
    Private DMS As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Public quantity and price list, rebuilt on every tong_hop_kl_LT call; afterwards it holds
    ''' the priced entries, and only entries 77 to 79 carry a quantity from that run.
    ''' </summary>
    Public DKL As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Price list from TaiFileGiaThang, refreshed on each call and used here only by Calculate.
    ''' </summary>
    Private DGT As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' txt_gia_tri is ByRef, so the caller's variable receives the total sentence. Data123 is
    ''' cleared and refilled with six-cell summary rows and four-cell detail rows, and TabControl1
    ''' moves to its last tab. A cancelled selection returns before any field, text or control is
    ''' changed.
    ''' </summary>
    Public Sub tong_hop_kl_LT(ByRef txt_gia_tri As String, Data123 As DataGridView, TabControl1 As TabControl)
        'Lấy khối lượng lanh tô theo tên
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' DXF filter: code 0 matches any polyline type, -3 marks the extended-data section, and
        ' 1001 requires data registered under MELRONIA_VALLAVAN.
        Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {
            New TypedValue(0, "*POLYLINE"),
            New TypedValue(-3),
            New TypedValue(1001, "MELRONIA_VALLAVAN")
        }))
        If psr.Status <> PromptStatus.OK Then Return
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim KHOILUONG As New List(Of List(Of String))
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim currentBlockTable As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim selobj As New List(Of Curve)
            For Each it As SelectedObject In psr.Value
                Dim pline2d As Curve = TryCast(trans.GetObject(it.ObjectId, OpenMode.ForRead), Curve)
                ' Each object is checked again after the filter: TryCast drops anything that is
                ' not a Curve, and curves without Bounds are dropped because the sort below
                ' dereferences Bounds.Value.
                If pline2d IsNot Nothing AndAlso pline2d.GetXDataForApplication("MELRONIA_VALLAVAN") IsNot Nothing AndAlso pline2d.Bounds.HasValue Then selobj.Add(pline2d)
            Next
            ' Centres are rounded to one decimal, so curves whose X values round alike form one
            ' column, which is then ordered top-down by the negated Y. For example, centres
            ' (100.04, 50) and (100.02, 80) both give X 100.0, and the one at Y 80 comes first.
            ' This order decides which curve represents a merged group and what number it gets.
            Dim Lanhtos As List(Of LanhTo_info) = selobj.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)).
                                          ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)).
                                          Select(Function(x) New LanhTo_info(x)).ToList
            Dim Lanhtos_gop As New List(Of LanhTo_info)
            Dim DataLT As New List(Of LanhTo)
            For Each NHL As LanhTo_info In Lanhtos
                '-------------------------LỌC CÁC MELRONIA GIỐNG NHAU---------------------------------
                Dim existingLT As LanhTo_info = Lanhtos_gop.FirstOrDefault(Function(x) x.lt_Ltuong = NHL.lt_Ltuong AndAlso x.lt_H1 = NHL.lt_H1 AndAlso x.lt_thep = NHL.lt_thep)
                If existingLT IsNot Nothing Then
                    existingLT.Count += 1
                    existingLT.CVS.Add(NHL.Curve)
                Else
                    Lanhtos_gop.Add(NHL)
                    NHL.CVS = New DBObjectCollection
                    NHL.CVS.Add(NHL.Curve)
                End If
            Next
            ' Merged entries become LanhTo items in the same order, so DataLT index + 1 is the
            ' number shown in each detail line.
            For Each NHL As LanhTo_info In Lanhtos_gop
                DataLT.Add(NHL.ToLanhto())
            Next
            '-------------------------------------------------------------------------------
            Dim a As New List(Of String)
            a.Add("Mã hiệu")
            a.Add("Nội dung công việc")
            a.Add("Đơn vị")
            a.Add("Khối lượng")
            a.Add("Đơn giá")
            a.Add("Thành tiền")
            KHOILUONG.Add(a)
            '------------------------------------------------------------------
            '-----------------------------------------------------------------------
            DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' The three percentages come from the user's saved settings, and the literal defaults
            ' are used when nothing is stored. Maths.CDouble converts each one, with 0 passed as
            ' its second argument.
            Dim cpGT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")

            DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, Mat_Bang_Dam.Maths.CDouble(cpGT, 0), Mat_Bang_Dam.Maths.CDouble(cpLN, 0), Mat_Bang_Dam.Maths.CDouble(cpVAT, 0))
            ' Prices, codes, names and units are copied out by index after Calculate has filled
            ' DonGia, so the reset of quantities below does not affect them.
            Dim donGiaList As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList()
            Dim mahieuList As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList()
            Dim tencvList As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList()
            Dim donViList As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList()
            '----------------------VÁN KHUÔN LANH TÔ-----------------
            Dim KL_TP As New List(Of List(Of String))
            Dim tong As Double = 0
            ' Every entry's quantity is reset, so only the three entries updated below carry a
            ' value from this run.
            For Each kl As DuToan.DinhMuc In DKL
                kl.KhoiLuong = 0
            Next
            a = New List(Of String)
            ' Entries 77, 78 and 79 are taken by fixed position for the three sections; if DKL
            ' holds fewer than 80 entries, an ArgumentOutOfRangeException is thrown.
            a.Add(mahieuList(77))
            a.Add(tencvList(77))
            a.Add(donViList(77))
            KL_TP = New List(Of List(Of String))
            tong = 0
            For Each khoiluong_phu In DataLT
                Dim a1 As New List(Of String)
                a1.Add("")
                ' In VB, + binds tighter than &, so IndexOf + 1 is computed before concatenation.
                ' The first item therefore reads as its Ten followed by 1, then the VK1s formula
                ' text and VK1 rounded to two decimals.
                a1.Add(khoiluong_phu.Ten & DataLT.IndexOf(khoiluong_phu) + 1 & ": " & khoiluong_phu.VK1s & " = " & ToStr(khoiluong_phu.VK1, 2))
                a1.Add("")
                a1.Add("")
                tong += khoiluong_phu.VK1
                KL_TP.Add(a1)
            Next
            a.Add(ToStr(tong, 2))
            ' With the "#,###" format, a value of 0 becomes an empty string, so a zero price or
            ' amount shows as a blank cell.
            a.Add(donGiaList(77).ToString("#,###"))
            a.Add((donGiaList(77) * tong).ToString("#,###"))
            KHOILUONG.Add(a)
            KHOILUONG.AddRange(KL_TP)
            ' UpdateDM receives the entry, the section total, a fixed label and each detail row
            ' flattened by joining its four cells, of which only the second is non-empty.
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(77), tong, "LANH TÔ", KL_TP.Select(Function(x) String.Join("", x)).ToList)
            '---------------------------------------------------- 
            '----------------------CỐT THÉP-----------------
            a = New List(Of String)
            ' Same pattern as the formwork section, but using thep1s and thep1 of each item.
            a.Add(mahieuList(78))
            a.Add(tencvList(78))
            a.Add(donViList(78))
            KL_TP = New List(Of List(Of String))
            tong = 0
            For Each khoiluong_phu In DataLT
                Dim a1 As New List(Of String)
                a1.Add("")
                a1.Add(khoiluong_phu.Ten & DataLT.IndexOf(khoiluong_phu) + 1 & ": " & khoiluong_phu.thep1s & " = " & ToStr(khoiluong_phu.thep1, 2))
                a1.Add("")
                a1.Add("")
                tong += khoiluong_phu.thep1
                KL_TP.Add(a1)
            Next
            a.Add(ToStr(tong, 2))
            a.Add(donGiaList(78).ToString("#,###"))
            a.Add((donGiaList(78) * tong).ToString("#,###"))
            KHOILUONG.Add(a)
            KHOILUONG.AddRange(KL_TP)
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(78), tong, "LANH TÔ", KL_TP.Select(Function(x) String.Join("", x)).ToList)
            '---------------------------------------------------- 
            '----------------------LANH TÔ-----------------
            a = New List(Of String)
            ' Same pattern again, using BT1s and BT1.
            a.Add(mahieuList(79))
            a.Add(tencvList(79))
            a.Add(donViList(79))
            KL_TP = New List(Of List(Of String))
            tong = 0
            For Each khoiluong_phu In DataLT
                Dim a1 As New List(Of String)
                a1.Add("")
                a1.Add(khoiluong_phu.Ten & DataLT.IndexOf(khoiluong_phu) + 1 & ": " & khoiluong_phu.BT1s & " = " & ToStr(khoiluong_phu.BT1, 2))
                a1.Add("")
                a1.Add("")
                tong += khoiluong_phu.BT1
                KL_TP.Add(a1)
            Next
            a.Add(ToStr(tong, 2))
            a.Add(donGiaList(79).ToString("#,###"))
            a.Add((donGiaList(79) * tong).ToString("#,###"))
            KHOILUONG.Add(a)
            KHOILUONG.AddRange(KL_TP)
            DuToan.TaiFileDinhMuc.UpdateDM(DKL(79), tong, "LANH TÔ", KL_TP.Select(Function(x) String.Join("", x)).ToList)
            '---------------------------------------------------- 
            'Lấy giá trị vào textbox
            Dim thanhtien As Double = 0
            ' Only summary rows have six cells; detail rows have four and are skipped, as are
            ' summary rows whose amount was formatted as empty. CDbl parses the grouped text back
            ' with the current culture. For example, "1,500,000" and "250,000" add up to 1,750,000
            ' when the comma is the group separator.
            For Each dong As List(Of String) In KHOILUONG.Skip(1)
                If dong.Count >= 6 AndAlso dong(5) <> "" Then
                    thanhtien += CDbl(dong(5))
                End If
            Next
            txt_gia_tri = "Tổng giá trị phần lanh tô là: " & thanhtien.ToString("#,###") & " VNĐ"
            ' Commit closes the transaction; in this routine the selected curves are only read.
            trans.Commit()
            '----------------------------------------------------
        End Using
        'Lấy giá trị vào datagrid
        If KHOILUONG.Count > 1 Then
            ' The grid is replaced only when rows beyond the header exist. Each row's cell list
            ' becomes one grid row, so the grid needs at least six columns.
            Data123.Rows.Clear()
            For Each newline As List(Of String) In KHOILUONG
                Data123.Rows.Add(newline.ToArray)
            Next
        End If
        TabControl1.SelectedIndex = TabControl1.TabCount - 1

    End Sub
    ''' <summary>
    ''' Returns a four-column table: a header, then for each of four work items a summary row with
    ''' its total, followed by one detail row per merged group. It also adds a text label beside
    ''' every selected curve and commits, so each call writes another set of labels into the current
    ''' space.
    ''' </summary>
    Public Function Lay_Khoi_luong_lanhto() As List(Of List(Of String))
        Dim KHOILUONG As New List(Of List(Of String))
        Dim a2 As New List(Of String)
        'Lấy khối lượng lanh tô theo tên
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {
            New TypedValue(0, "*POLYLINE"),
            New TypedValue(-3),
            New TypedValue(1001, "MELRONIA_VALLAVAN")
        }))
        ' A cancelled selection returns the empty list, without even the header row.
        If psr.Status <> PromptStatus.OK Then Return KHOILUONG
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' Current space is opened for write because the label texts are appended to it further
            ' down.
            Dim currentBlockTable As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim selobj As New List(Of Curve)
            For Each it As SelectedObject In psr.Value
                Dim pline2d As Curve = TryCast(trans.GetObject(it.ObjectId, OpenMode.ForRead), Curve)
                If pline2d IsNot Nothing AndAlso pline2d.GetXDataForApplication("MELRONIA_VALLAVAN") IsNot Nothing AndAlso pline2d.Bounds.HasValue Then selobj.Add(pline2d)
            Next
            Dim Lanhtos As List(Of LanhTo_info) = selobj.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)).
                                          ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)).
                                          Select(Function(x) New LanhTo_info(x)).ToList
            Dim Lanhtos_gop As New List(Of LanhTo_info)
            For Each NHL As LanhTo_info In Lanhtos
                '-------------------------LỌC CÁC MELRONIA GIỐNG NHAU---------------------------------
                Dim existingLT As LanhTo_info = Lanhtos_gop.FirstOrDefault(Function(x) Maths.Eq(x.lt_Ltuong, NHL.lt_Ltuong, 0.1) AndAlso Maths.Eq(x.lt_H1, NHL.lt_H1, 0.1) AndAlso Maths.Eq(x.lt_thep, NHL.lt_thep, 0.1))
                If existingLT IsNot Nothing Then
                    existingLT.Count += 1
                    existingLT.CVS.Add(NHL.Curve)
                Else
                    Lanhtos_gop.Add(NHL)
                    NHL.CVS = New DBObjectCollection
                    NHL.CVS.Add(NHL.Curve)
                End If
            Next
            '-------------------------------------------------------------------------------
            '------------------------------------------------------------------------
            a2.Add("STT")
            a2.Add("Nội dung công việc")
            a2.Add("Đơn vị")
            a2.Add("Khối lượng")
            KHOILUONG.Add(a2)
            '----------------------------------------------------------------------------------
            a2 = New List(Of String)
            a2.Add("1")
            a2.Add("Ván khuôn lanh tô, ô văng, giằng tường")
            a2.Add("m2")
            Dim kl_tp As New List(Of List(Of String))
            Dim tong_VK As Double = 0
            For Each NHL As LanhTo_info In Lanhtos_gop
                Dim a3 As New List(Of String)

                ' Dimensions are divided by 1000 and rounded to two decimals through ToStr, then
                ' implicitly converted back to Double. The length includes both embedded ends:
                ' Ltuong 1200 and NgamTuong 200 give (1200 + 400) / 1000 = 1.6.
                Dim sums_1 As Double = ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2)
                Dim sumH1 As Double = ToStr(NHL.lt_H1 / 1000, 2)
                Dim sumH2 As Double = ToStr(NHL.lt_H2 / 1000, 2)
                Dim sumB1 As Double = ToStr(NHL.lt_B1 / 1000, 2)
                Dim sumb2 As Double = ToStr(NHL.lt_b2 / 1000, 2)
                Dim vk_ngoai As Double = sums_1 * (sumB1 + 2 * sumH1)
                Dim vk_trong As Double = sums_1 * (sumB1 + sumb2 + sumH1 + sumH2 + sumH1 - sumH2)
                ' The type value is rounded through ToStr and compared with 3. Type 3 entries are
                ' labelled LOV and use the two-part section; all others are LT.
                If ToStr(NHL.lt_Loai_LT, 2) = 3 Then
                    a3.Add("")
                    ' The +H2 and -H2 terms cancel, so the area is length * (B1 + b2 + 2*H1). The
                    ' figure after "=" comes from unrounded dimensions, while tong_VK uses the
                    ' rounded ones, so the details and the total can differ in the last digit.
                    a3.Add("LOV-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*(" & ToStr(NHL.lt_B1 / 1000, 2) & "+" & ToStr(NHL.lt_b2 / 1000, 2) & "+" _
                          & ToStr(NHL.lt_H1 / 1000, 2) & "+" & ToStr(NHL.lt_H2 / 1000, 2) & "+" & ToStr(NHL.lt_H1 / 1000, 2) & "-" & ToStr(NHL.lt_H2 / 1000, 2) & ")" & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000 + NHL.lt_b2 / 1000 + NHL.lt_H1 / 1000 + NHL.lt_H2 / 1000 + NHL.lt_H1 / 1000 - NHL.lt_H2 / 1000) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_VK += sums_1 * (sumB1 + sumb2 + sumH1 + sumH2 + sumH1 - sumH2) * NHL.Count
                    kl_tp.Add(a3)
                Else
                    a3.Add("")
                    ' Worked example: length 1.6, B1 220, H1 200 and Count 2 give 1.6 * (0.22 +
                    ' 2*0.2) * 2 = 1.984, shown to two decimals.
                    a3.Add("LT-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*(" & ToStr(NHL.lt_B1 / 1000, 2) & "+" & 2 & "*" & ToStr(NHL.lt_H1 / 1000, 2) & ")" & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000 + 2 * (NHL.lt_H1 / 1000)) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_VK += sums_1 * (sumB1 + 2 * sumH1) * NHL.Count
                    kl_tp.Add(a3)
                End If
                ' One label is placed per member curve and numbered by the group's 1-based
                ' position, so every curve in a merged group carries the same LT-n or LOV-n text
                ' that appears in the table.
                For Each objt As Object In NHL.CVS
                    Dim cv As Curve = TryCast(objt, Curve)
                    If cv Is Nothing Then Continue For
                    Dim text As New DBText
                    text.Height = 150
                    text.TextString = If(ToStr(NHL.lt_Loai_LT, 2) = 3, "LOV-", "LT-") & Lanhtos_gop.IndexOf(NHL) + 1
                    text.Layer = LA_TEXT()
                    ' The text sits at the bounding-box centre shifted 200 drawing units in +X,
                    ' with height 150, on the layer returned by LA_TEXT.
                    text.Position = New Point3d(0.5 * (cv.Bounds.Value.MaxPoint.X + cv.Bounds.Value.MinPoint.X) + 200, 0.5 * (cv.Bounds.Value.MaxPoint.Y + cv.Bounds.Value.MinPoint.Y), 0)
                    currentBlockTable.AppendEntity(text)
                    ' The new entity is registered with the transaction so that it is saved on
                    ' Commit.
                    trans.AddNewlyCreatedDBObject(text, True)
                Next
            Next
            ' The summary quantity is the sum of the per-group values built from the rounded
            ' dimensions.
            a2.Add(ToStr(tong_VK, 2))
            KHOILUONG.Add(a2)
            KHOILUONG.AddRange(kl_tp)
            '------------------------------------------------------------------------
            a2 = New List(Of String)
            a2.Add("2")
            a2.Add("Bê tông lanh tô, ô văng, giằng tường")
            a2.Add("m3")
            kl_tp = New List(Of List(Of String))
            Dim tong_BT As Double = 0
            For Each NHL As LanhTo_info In Lanhtos_gop
                Dim a3 As New List(Of String)
                Dim sums_1 As Double = ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2)
                Dim sumH1 As Double = ToStr(NHL.lt_H1 / 1000, 2)
                Dim sumH2 As Double = ToStr(NHL.lt_H2 / 1000, 2)
                Dim sumB1 As Double = ToStr(NHL.lt_B1 / 1000, 2)
                Dim sumb2 As Double = ToStr(NHL.lt_b2 / 1000, 2)
                Dim vk_ngoai As Double = sums_1 * sumB1 * sumH1
                Dim vk_trong As Double = sums_1 * (sumB1 * sumH1 + sumb2 * sumH2)
                ' Concrete volume is length * B1 * H1 for LT, and type 3 adds a second part, b2 *
                ' H2. Example: length 1.6, B1 0.22 and H1 0.2 give 0.0704.
                If ToStr(NHL.lt_Loai_LT, 2) = 3 Then
                    a3.Add("")
                    a3.Add("LOV-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*(" & ToStr(NHL.lt_B1 / 1000, 2) & "*" & ToStr(NHL.lt_H1 / 1000, 2) & "+" & ToStr(NHL.lt_b2 / 1000, 2) & "*" & ToStr(NHL.lt_H2 / 1000, 2) & ")" & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000 * (NHL.lt_H1 / 1000) + NHL.lt_b2 / 1000 * (NHL.lt_H2 / 1000)) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_BT += sums_1 * (sumB1 * sumH1 + sumb2 * sumH2) * NHL.Count
                    kl_tp.Add(a3)
                Else
                    a3.Add("")
                    a3.Add("LT-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*" & ToStr(NHL.lt_B1 / 1000, 2) & "*" & ToStr(NHL.lt_H1 / 1000, 2) & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000) * (NHL.lt_H1 / 1000) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_BT += sums_1 * sumB1 * sumH1 * NHL.Count
                    kl_tp.Add(a3)
                End If
            Next
            a2.Add(ToStr(tong_BT, 2))
            KHOILUONG.Add(a2)
            KHOILUONG.AddRange(kl_tp)
            '------------------------------------------------------------------------
            a2 = New List(Of String)
            a2.Add("3")
            a2.Add("Sản xuất và lắp dựng cốt thép lanh tô, ô văng giằng tường")
            a2.Add("kg")
            kl_tp = New List(Of List(Of String))
            Dim tong_sx As Double = 0
            ' Steel is taken directly from lt_thep, without the /1000 conversion, and multiplied
            ' by Count. These labels have no hyphen, unlike the other sections.
            For Each NHL As LanhTo_info In Lanhtos_gop
                Dim a3 As New List(Of String)
                If ToStr(NHL.lt_Loai_LT, 2) = 3 Then
                    a3.Add("")
                    a3.Add("LOV" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr(NHL.lt_thep, 2) & If(NHL.Count > 1, ")", "") & " = " & ToStr(NHL.lt_thep * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_sx += NHL.lt_thep * NHL.Count
                    kl_tp.Add(a3)
                Else
                    a3.Add("")
                    a3.Add("LT" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr(NHL.lt_thep, 2) & If(NHL.Count > 1, ")", "") & " = " & ToStr(NHL.lt_thep * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_sx += NHL.lt_thep * NHL.Count
                    kl_tp.Add(a3)
                End If
            Next
            a2.Add(ToStr(tong_sx, 2))
            KHOILUONG.Add(a2)
            KHOILUONG.AddRange(kl_tp)
            '------------------------------------------------------------------------
            a2 = New List(Of String)
            a2.Add("4")
            a2.Add("Trát lanh tô, ô văng, giằng tường")
            a2.Add("m2")
            kl_tp = New List(Of List(Of String))
            Dim tong_trat As Double = 0
            For Each NHL As LanhTo_info In Lanhtos_gop
                Dim a3 As New List(Of String)

                ' For LT, plaster uses the same formula as formwork. For type 3, b2 counts twice
                ' and the H2 terms again cancel, giving length * (B1 + 2*b2 + 2*H1).
                Dim sums_1 As Double = ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2)
                Dim sumH1 As Double = ToStr(NHL.lt_H1 / 1000, 2)
                Dim sumH2 As Double = ToStr(NHL.lt_H2 / 1000, 2)
                Dim sumB1 As Double = ToStr(NHL.lt_B1 / 1000, 2)
                Dim sumb2 As Double = ToStr(NHL.lt_b2 / 1000, 2)
                Dim vk_ngoai As Double = sums_1 * (sumB1 + 2 * sumH1)
                Dim vk_trong As Double = sums_1 * (sumB1 + 2 * sumb2 + sumH1 + sumH2 + sumH1 - sumH2)
                If ToStr(NHL.lt_Loai_LT, 2) = 3 Then
                    a3.Add("")
                    ' ToStr(2, 2) formats the literal factor the same way as the dimensions around
                    ' it.
                    a3.Add("LOV-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*(" & ToStr(NHL.lt_B1 / 1000, 2) & "+" & ToStr(2, 2) & "*" & ToStr(NHL.lt_b2 / 1000, 2) & "+" & ToStr(NHL.lt_H1 / 1000, 2) & "+" & ToStr(NHL.lt_H2 / 1000, 2) & "+" & ToStr(NHL.lt_H1 / 1000, 2) & "-" & ToStr(NHL.lt_H2 / 1000, 2) & ")" & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000 + 2 * (NHL.lt_b2 / 1000) + NHL.lt_H1 / 1000 + NHL.lt_H2 / 1000 + NHL.lt_H1 / 1000 - NHL.lt_H2 / 1000) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_trat += sums_1 * (sumB1 + 2 * sumb2 + sumH1 + sumH2 + sumH1 - sumH2) * NHL.Count
                    kl_tp.Add(a3)
                Else
                    a3.Add("")
                    a3.Add("LT-" & Lanhtos_gop.IndexOf(NHL) + 1 & ": " & If(NHL.Count > 1, NHL.Count & "*(", "") & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000, 2) & "*(" & ToStr(NHL.lt_B1 / 1000, 2) & "+" & 2 & "*" & ToStr(NHL.lt_H1 / 1000, 2) & ")" & If(NHL.Count > 1, ")", "") & " = " & ToStr((NHL.lt_Ltuong + 2 * NHL.lt_NgamTuong) / 1000 * (NHL.lt_B1 / 1000 + 2 * (NHL.lt_H1 / 1000)) * NHL.Count, 2))
                    a3.Add("")
                    a3.Add("")
                    tong_trat += sums_1 * (sumB1 + 2 * sumH1) * NHL.Count
                    kl_tp.Add(a3)
                End If

            Next
            a2.Add(ToStr(tong_trat, 2))
            KHOILUONG.Add(a2)
            KHOILUONG.AddRange(kl_tp)
            ' Commit saves the label texts added in the formwork loop; disposing without it would
            ' discard them.
            trans.Commit()
        End Using
        Return KHOILUONG
    End Function


End Module
