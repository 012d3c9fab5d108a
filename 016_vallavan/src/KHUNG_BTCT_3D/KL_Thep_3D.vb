' Collects reinforcement steel quantities for four element types from steel summary tables the
' user picks in the drawing. The types are taken in a fixed order: foundation, column, beam, slab.
' For each type the user is asked first, the table is read, and masses are summed in three
' diameter classes. A priced row plus three unnumbered detail rows is appended, and the matching
' DKL entry is updated. Skipping a type or finding no steel leaves stt and strs unchanged.
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Namespace KHUNG_BTCT_3D
Friend Module KL_Thep_3D
    ''' <summary>
    ''' The fixed DKL indices 22, 59, 66 and 69 select the norm entry used for each element type.
    ''' </summary>
    Friend Sub QuetThep(strs As List(Of List(Of String)), ByRef stt As Integer, MaHieu_dt As List(Of String), NoiDung_dt As List(Of String), DonVi_dt As List(Of String), DonGia_dt As List(Of Double), DKL As List(Of DinhMuc))
        ' Móng (idx 22), Cột (59), Dầm (66), Sàn (69)
        QuetMotLoai(strs, stt, 22, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, "móng", "MÓNG")
        QuetMotLoai(strs, stt, 59, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, "cột", "CỘT")
        QuetMotLoai(strs, stt, 66, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, "dầm", "DẦM")
        QuetMotLoai(strs, stt, 69, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, "sàn", "SÀN")
    End Sub

    Private Sub QuetMotLoai(strs As List(Of List(Of String)), ByRef stt As Integer, dklIndex As Integer, MaHieu_dt As List(Of String), NoiDung_dt As List(Of String), DonVi_dt As List(Of String), DonGia_dt As List(Of Double), DKL As List(Of DinhMuc), tenLoai As String, hangMuc As String)
        ' Skips the type when the norm list is too short to hold its index.
        If DKL.Count <= dklIndex Then Exit Sub
        ' Any answer other than Yes skips this type without reading the drawing.
        If System.Windows.MessageBox.Show("Quét bảng thống kê thép " & tenLoai & "?", "Thép " & tenLoai, System.Windows.MessageBoxButton.YesNo) <> System.Windows.MessageBoxResult.Yes Then Exit Sub

        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim BangTH = DocBangTongHopThep.DocBangTH(ed, "Thép " & tenLoai)
        If BangTH Is Nothing OrElse BangTH.Steels Is Nothing OrElse Not BangTH.Steels.Any() Then Exit Sub

        Dim sum_d10 As Double = DocBangTongHopThep.D10(BangTH.Steels)
        Dim sum_d18 As Double = DocBangTongHopThep.D18(BangTH.Steels)
        Dim sum_d18p As Double = DocBangTongHopThep.D18p(BangTH.Steels)
        Dim totalMass As Double = sum_d10 + sum_d18 + sum_d18p
        ' A zero total adds no row and does not advance stt.
        If totalMass <= 0 Then Exit Sub

        ' The amount is unit price × total mass. The "#,###" format groups thousands and prints an
        ' empty cell for zero.
        Dim row = New List(Of String) From {stt.ToString, MaHieu_dt(dklIndex), NoiDung_dt(dklIndex), DonVi_dt(dklIndex), Draws.ToStr(totalMass, 2), DonGia_dt(dklIndex).ToString("#,###"), (DonGia_dt(dklIndex) * totalMass).ToString("#,###")}
        ' Only the main row is numbered; the detail rows leave the first cell empty.
        stt += 1

        ' Chi tiết theo đường kính (không đánh số thứ tự)
        Dim details As New List(Of List(Of String)) From {
            New List(Of String) From {"", "", "Thép d≤10: " & Draws.ToStr(sum_d10, 2), "", "", "", "", "", "", "", "", ""},
            New List(Of String) From {"", "", "Thép 10<d≤18: " & Draws.ToStr(sum_d18, 2), "", "", "", "", "", "", "", "", ""},
            New List(Of String) From {"", "", "Thép d>18: " & Draws.ToStr(sum_d18p, 2), "", "", "", "", "", "", "", "", ""}
        }

        strs.Add(row)
        strs.AddRange(details)

        ' Each detail row has 12 cells, so Take(Count-5) keeps the first 7 and joins them. Since
        ' all but the third are empty, this yields just the text such as "Thép d≤10: …".
        TaiFileDinhMuc.UpdateDM(DKL(dklIndex), totalMass, "THÉP " & hangMuc, details.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
    End Sub

End Module
End Namespace
