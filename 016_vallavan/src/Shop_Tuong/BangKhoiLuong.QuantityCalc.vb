' Computes quantity takeoff figures from millimetre inputs: floor rows are merged, ordered and
' labelled, and wall masonry volumes and plaster areas are derived with deductions for openings
' and intersections. Volumes are divided by 1e9 to give m³ and areas by 1e6 to give m². TinhXay
' subtracts TinhTruGiaoXay, and TinhTratTrong and TinhTratNgoai both start from TratTho's gross
' face area. Small helpers at the end round values and format them with the invariant culture.
Imports System.Globalization

Namespace Shop_Tuong
Partial Public Module BangKhoiLuong


    ' =====================================================
    ' GOM NHÓM SÀN — gộp các hàng cùng khóa thành 1
    ' =====================================================
    Private Function GomNhomSan(ByVal rows As List(Of KLSanDong)) As List(Of KLSanDong)
        ' Merging happens in place: the first row seen for a key is the object that gets
        ' accumulated into and returned, so the caller's row objects are changed.
        Dim result As New List(Of KLSanDong)
        Dim dict As New Dictionary(Of String, KLSanDong)

        For Each r As KLSanDong In rows
            ' Key gom nhóm: O_LE theo dày; TREN_TUONG theo rộng và dày; LO mang ký hiệu cố định theo tầng nên KHÔNG gộp giữa các tầng;
            ' còn lại mới gộp theo kích thước
            Dim key As String
            If r.LoaiDong = "O_LE" Then
                ' CInt rounds to the nearest integer, and halves go to the even value, so
                ' thicknesses of 119.6 and 120.4 both produce the key "O_LE|120" and are merged.
                key = "O_LE|" & CInt(r.DayMm)
            ElseIf r.LoaiDong = "TREN_TUONG" Then
                key = "TRENT|" & CInt(r.RongMm) & "|" & CInt(r.DayMm)
            ElseIf r.LoaiDong = "LO" AndAlso Not String.IsNullOrWhiteSpace(r.KyHieu) Then
                key = "LO|" & r.KyHieu.Trim() & "|" & CInt(r.DayMm)
            ElseIf r.LaChuNhat Then
                key = r.LoaiDong & "|" & CInt(r.DaiMm) & "x" & CInt(r.RongMm) & "|" & CInt(r.DayMm)
            Else
                ' Area is keyed in units of 1000 mm², so DienTichMm2 = 2,500,400 gives "A2500".
                ' Shapes whose area and perimeter round to the same values therefore merge.
                key = r.LoaiDong & "|A" & CInt(r.DienTichMm2 / 1000) & "|C" & CInt(r.ChuViMm) & "|" & CInt(r.DayMm) & "|" & CInt(r.DaiMm)
            End If
            Dim existing As KLSanDong = Nothing
            If dict.TryGetValue(key, existing) Then
                ' Cộng dồn diện tích và chiều dài, hoặc số lượng
                If r.LoaiDong = "O_LE" OrElse r.LoaiDong = "TREN_TUONG" Then
                    existing.DienTichMm2 += r.DienTichMm2
                    existing.DaiMm += r.DaiMm
                Else
                    existing.SoLuong += r.SoLuong
                End If
                ' Cộng phần trừ bê tông / ván khuôn
                existing.TruBtMm3 += r.TruBtMm3
                existing.TruVkMm2 += r.TruVkMm2
                ' Gộp tọa độ để xuất nhãn LO
                existing.CacTam.AddRange(r.CacTam)
            Else
                ' The dictionary and the result list hold the same object, so later additions to
                ' `existing` show up in `result`.
                dict(key) = r
                result.Add(r)
            End If
        Next

        '+ sắp xếp theo thứ tự để đánh nhãn
        Dim thuTu As Func(Of String, Integer) = Function(ld As String)
                                                    Select Case ld
                                                        Case "O"
                                                            Return 0
                                                        Case "O_LE"
                                                            Return 1
                                                        Case "BIEN"
                                                            Return 2
                                                        Case "BIEN_LO"
                                                            Return 3
                                                        Case "TREN_TUONG"
                                                            Return 4
                                                        Case "TAM"
                                                            Return 5
                                                        Case Else
                                                            Return 6
                                                    End Select
                                                End Function
        ' List.Sort is not stable, so rows with equal rank, such as LO rows, may not keep their
        ' input order.
        result.Sort(Function(a, b) thuTu(a.LoaiDong).CompareTo(thuTu(b.LoaiDong)))

        '+ Đánh nhãn
        Dim cnt_O As Integer = 0, cnt_lo As Integer = 0, cnt_ga As Integer = 0, cnt_gu As Integer = 0, cnt_bl As Integer = 0
        For Each r As KLSanDong In result
            Select Case r.LoaiDong
                Case "O"
                    cnt_O += 1
                    r.KyHieu = "SA-" & cnt_O
                Case "O_LE"
                    ' Nhóm ô lẻ do cắt giao tọa độ: dùng nhãn chung SA-L (gom chung, không đánh số riêng)
                    r.KyHieu = "SA-L"
                Case "TAM"
                    cnt_gu += 1 : r.KyHieu = "SBT-" & cnt_gu
                Case "TREN_TUONG"
                    r.KyHieu = "SA-T"
                Case "LO"
                    ' Hàng LO giữ nguyên ký hiệu gốc nếu đã có
                    If String.IsNullOrWhiteSpace(r.KyHieu) Then
                        ' Chưa có ký hiệu: đánh số LO-n
                        cnt_lo += 1 : r.KyHieu = "LO-" & cnt_lo
                    End If
                Case "BIEN_LO"
                    cnt_bl += 1 : r.KyHieu = "BL-" & cnt_bl
                Case Else
                    ' BIEN rows and any unrecognised type fall through to here and are numbered
                    ' BS-n.
                    cnt_ga += 1 : r.KyHieu = "BS-" & cnt_ga
            End Select
        Next

        Return result
    End Function

    ' =====================================================
    ' KHỐI LƯỢNG TƯỜNG
    ' =====================================================
    Public Function TinhTruXay(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        ' Each XayCua entry holds an opening's two dimensions in mm.
        For Each pair As Double() In g.XayCua
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next

        ' Opening area times wall thickness gives mm³. For example, 900×2100 in a 220 mm wall
        ' gives 415,800,000 mm³, or 0.4158 m³.
        Return tru * g.Day / 1.0E+9
    End Function
    Public Function TinhTruTrat(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        For Each pair As Double() In g.TratCuaTrong
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        For Each pair As Double() In g.TratCuaNgoai
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next

        ' Inner and outer opening areas are summed and converted from mm² to m².
        Return tru / 1.0E+6
    End Function
    Public Function TinhTratMa(ByVal g As KLTuongDong) As Double
        Dim sol As Double = 0.0
        For Each pair As Double() In g.XayCua
            ' A third value above 0.5 selects the full perimeter 2(w+h); otherwise the result is
            ' w+2h. For 900×2100 with a flag of 0, that is 5100 mm, and a 220 mm wall gives 1.122
            ' m².
            sol += If(pair(2) > 0.5, 2 * (pair(0) + pair(1)), pair(0) + 2 * pair(1))
        Next
        Return sol * g.Day / 1.0E+6
    End Function
    ' =====================================================
    ' TRỪ GIAO
    ' =====================================================
    Public Function TinhTruGiaoXay(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        For Each pair As Double() In g.XayGiao
            ' Trừ thể tích
            tru += pair(0) * pair(1) * pair(2)
        Next
        Return tru / 1.0E+9
    End Function
    Public Function TinhTruGiaoTrat(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        For Each pair As Double() In g.TratGiaoTrong
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        For Each pair As Double() In g.TratGiaoNgoai
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        Return tru / 1.0E+6
    End Function
    Public Function TinhXay(ByVal g As KLTuongDong) As Double
        ' The gross volume covers all SoLuong copies. Only the intersection volume is subtracted
        ' here.
        Return g.SoLuong * g.Dai * g.Cao * g.Day / 1.0E+9 - TinhTruGiaoXay(g)
    End Function

    ' =====================================================
    ' TRÁT TRONG NGOÀI
    ' =====================================================
    Private Function TratTho(ByVal g As KLTuongDong, ByVal mode As String) As Double
        Dim result As Double = 0.0
        Dim c As Integer
        ' Faces 0 and 1 span the wall length and faces 2 and 3 span its thickness. Each face
        ' counts only when ModeTrat for that face equals `mode`, and it uses its own CaoTrat
        ' height.
        For c = 0 To 3
            If g.ModeTrat(c) = mode Then
                If c = 0 OrElse c = 1 Then
                    ' Trái - Phải
                    result += g.Dai * g.CaoTrat(c)
                ElseIf c = 2 OrElse c = 3 Then
                    ' Đầu - Cuối
                    result += g.Day * g.CaoTrat(c)
                End If
            End If
        Next
        ' The total is multiplied by SoLuong, whereas the deductions in the callers are not.
        Return result * g.SoLuong
    End Function

    Public Function TinhTratTrong(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        For Each pair As Double() In g.TratCuaTrong
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        For Each pair As Double() In g.TratGiaoTrong
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        ' For example, a gross inner area of 12,000,000 mm² with 1,890,000 mm² of deductions gives
        ' 10.11 m².
        Return (TratTho(g, "Trong") - tru) / 1.0E+6
    End Function
    Public Function TinhTratNgoai(ByVal g As KLTuongDong) As Double
        Dim tru As Double = 0.0
        For Each pair As Double() In g.TratCuaNgoai
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        For Each pair As Double() In g.TratGiaoNgoai
            ' Trừ diện tích
            tru += pair(0) * pair(1)
        Next
        ' This mirrors TinhTratTrong but uses outer faces and outer deductions. The result goes
        ' negative if deductions exceed the gross area.
        Return (TratTho(g, "Ngoai") - tru) / 1.0E+6
    End Function


    ' =====================================================
    ' ĐỊNH DẠNG SỐ
    ' =====================================================
    Private Function Inv(ByVal v As Double) As String
        ' The result has at most two decimals and uses a dot separator, so 3.456 becomes "3.46"
        ' and 2.0 becomes "2".
        Return v.ToString("0.##", CultureInfo.InvariantCulture)
    End Function
    Private Function Mm(ByVal v As Double) As Double
        ' Math.Round defaults to rounding halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
        Return Math.Round(v, 0)
    End Function
    Private Function Inv0(ByVal v As Double) As String
        ' The same half-to-even rounding is applied before formatting, so no decimal part is
        ' printed.
        Return Math.Round(v, 0).ToString("0", CultureInfo.InvariantCulture)
    End Function
End Module
End Namespace
