' Turns the pipe-separated numbers stored on a solid into quantities. Calculate parses
' QtoData.Values, dispatches on TypeKey and fills a QtoResult. Every branch first checks that
' enough values were parsed and returns Nothing otherwise, as it also does for empty data or an
' unrecognised key. Column, beam and floor inputs are scaled from millimetres to metres, while the
' other branches use the values as stored.
Imports Autodesk.AutoCAD.Runtime

Public Module QtoCalculator

    ''' <summary>Kết quả tính toán volume/quantity</summary>
    Public Class QtoResult
        ''' <summary>
        ''' Fields start at zero, so each branch sets only the quantities that apply; a door result
        ''' leaves everything except DienTichCua at zero.
        ''' </summary>
        Public BeTong As Double = 0
        Public VanKhuon As Double = 0
        Public Xay As Double = 0
        Public Trat As Double = 0
        Public DienTichCua As Double = 0
    End Class

    ''' <summary>
    ''' Tính toán khối lượng từ QtoData
    ''' </summary>
    Public Function Calculate(qto As QtoXdataConsts.QtoData) As QtoResult
        If qto Is Nothing OrElse String.IsNullOrEmpty(qto.RawData) Then Return Nothing

        Dim result As New QtoResult()

        ' Parse chuỗi vật lý |
        Dim v() As Double = qto.Values()

        ' Dispatch: ObjectType đã biết mình là vật gì
        Select Case qto.TypeKey
            Case TYPE_COLUMN
                ' val1=w, val2=d, val3=h, val4=isCircle(0/1), val5=DkOrDienTich
                If v.Length < 5 Then Return Nothing
                Dim w As Double = v(0) * 0.001        ' Ép mm -> m
                Dim d As Double = v(1) * 0.001
                Dim h As Double = v(2) * 0.001
                Dim isCircle As Boolean = (v(3) <> 0)
                ' Rectangular concrete comes only from this area, not from w×d. For
                ' 300|400|3000|0|120000 it is 0.12 m² × 3 m = 0.36 m³, and the formwork is
                ' 2×(0.3+0.4)×3 = 4.2 m².
                Dim dk As Double = v(4) * 0.000001    ' Ép mm2 -> m2
                If isCircle Then
                    ' Round columns treat w as the diameter, so w=300 and h=3000 give π×0.15²×3 ≈
                    ' 0.212 m³ of concrete and π×0.3×3 ≈ 2.83 m² of formwork.
                    result.BeTong = Math.PI * (w / 2) * (w / 2) * h
                    result.VanKhuon = Math.PI * w * h
                Else
                    result.BeTong = dk * h
                    result.VanKhuon = 2.0 * (w + d) * h
                End If

            Case TYPE_BEAM
                ' val1=w, val2=hCot, val3=dai, val4=tiet_dien
                If v.Length < 4 Then Return Nothing
                Dim w As Double = v(0) * 0.001
                Dim h As Double = v(1) * 0.001
                Dim dai As Double = v(2) * 0.001
                Dim dSln As Double = v(3) * 0.001
                ' The slab thickness is subtracted from the height. w=200, h=500, dai=4000 and
                ' dSln=100 give 0.2×0.4×4 = 0.32 m³, and formwork of 4×(0.8+0.2) = 4.0 m² for two
                ' sides plus the bottom.
                Dim hDung As Double = (h - dSln)
                result.BeTong = w * hDung * dai
                result.VanKhuon = dai * (2.0 * hDung + w)

            Case TYPE_FLOOR
                ' val1=tiet_dien, val2=day
                If v.Length < 3 Then Return Nothing
                Dim tietDien As Double = v(0) * 0.000001 ' ép mm2 -> m2
                Dim day As Double = v(1) * 0.001
                result.BeTong = tietDien * day
                ' Formwork equals the slab area, so only the underside is counted; 10,000,000 mm²
                ' at 120 mm gives 1.2 m³ and 10 m².
                result.VanKhuon = tietDien

            Case TYPE_WALL
                ' Dynamic Block Params in Block: length_x, length_y, length_z, l_tru_cua, m_tru_cua
                If v.Length < 4 Then Return Nothing
                Dim lx As Double = v(0)
                Dim ly As Double = v(1)
                Dim lz As Double = v(2)
                Dim cloun As Double = v(3)
                ' The opening term is deducted over the full height. lx=5, ly=0.2, lz=3 and
                ' cloun=0.4 give Xay = 3 − 1.2 = 1.8 and Trat = 2×(1 − 0.4) = 1.2.
                result.Xay = lx * ly * lz - cloun * lz
                result.Trat = 2.0 * (lx * ly - cloun)
                ' Copying into VanKhuon and BeTong lets TESTQTO, which prints only those two
                ' fields, show the wall quantities.
                result.VanKhuon = result.Trat
                result.BeTong = result.Xay

            Case TYPE_WALL_DOOR, TYPE_WALL_WINDOW
                ' len cua, dong cua -> Dien tich cua
                If v.Length < 2 Then Return Nothing
                result.DienTichCua = v(0) * v(1)
                result.BeTong = 0
                result.VanKhuon = 0

            Case TYPE_FOUNDATION
                ' MONG DON CO DAY HOP LE: length_x, length_y, chieu_cao, length_x2, length_y2, hx, hy
                If v.Length < 8 Then Return Nothing
                Dim _LX1 As Double = v(0)
                Dim _LY1 As Double = v(1)
                Dim _H1 As Double = v(2)
                Dim _LX2 As Double = v(3)
                Dim _LY2 As Double = v(4)
                Dim _HX As Double = v(5)
                Dim _HY As Double = v(6)
                ' The sum is the base block, plus the pedestal _HX×_HY×_LY2, plus a term of the
                ' form h/6×(ab + (a+c)(b+d) + cd). That is the volume of a truncated rectangular
                ' pyramid with base _LX1×_LY1, top (_HY+0.1)×(_HX+0.1) and height _LX2.
                result.BeTong = (_LX1 * _LY1 * _H1) + (_HY * _HX * _LY2) + (_LX2 / 6 * ((_LX1 * _LY1) + (_LX1 + (_HY + 0.1)) * (_LY1 + (_HX + 0.1)) + (_HY + 0.1) * (_HX + 0.1)))
                ' Formwork covers only the sides of the base block and the pedestal; the sloped
                ' part adds none.
                result.VanKhuon = 2 * (_LX1 + _LY1) * _H1 + 2 * (_HY + _HX) * _LY2

            Case TYPE_PILECAP

                ' ĐÀI CỌC CÓ HẾ: chieu_dai_x, chieu_rong_y, chieu_cao_z, chieu_dai_coc_z, dk_x, dh_x, hinh_dang, chieu_dai_coc_x, chieu_dai_coc_y
                If v.Length < 10 Then Return Nothing
                Dim lx As Double = v(0)
                Dim ly As Double = v(1)
                Dim lz As Double = v(2)       ' Chiều cao dun to mm
                Dim cz As Double = v(3)
                Dim dkx As Double = v(4)
                Dim dhx As Double = v(5)
                ' CInt rounds half to even, so a stored 2.5 selects case 2, and 3.5 becomes 4 and
                ' falls to Case Else.
                Dim loaiHe As Integer = CInt(v(6))
                Dim cx As Double = v(7)  ' Cọc x
                Dim cy As Double = v(8)

                ' 1. Tinh Khối Hệ Đài
                Select Case loaiHe
                    Case 1
                        ' Mọi độ sâu lz -> o day day m_day_cang  
                        result.BeTong = lx * ly * lz + dkx * dhx * cz
                        result.VanKhuon = 2 * (lx + ly) * lz + 2 * (dkx + dhx) * cz
                    Case 2
                        ' Case 2 cuts one triangular corner with legs cx and cy. lx=ly=2, cx=0.6,
                        ' cy=0.8 and lz=1 give an area of 4 − 0.24 = 3.76 and a perimeter of
                        ' 2+2+1.4+1.2+1.0 = 7.6, where 1.0 is the hypotenuse.
                        result.BeTong = (lx * ly - 0.5 * cx * cy) * lz + dkx * dhx * cz
                        result.VanKhuon = (lx + ly + (lx - cx) + (ly - cy) + Math.Sqrt(cx * cx + cy * cy)) * lz + 2 * (dkx + dhx) * cz
                    Case 3
                        ' Case 3 cuts two such corners and replaces 2×(cx+cy) of edge with two
                        ' hypotenuses; every case also adds the dkx×dhx×cz block.
                        result.BeTong = (lx * ly - cx * cy) * lz + dkx * dhx * cz
                        result.VanKhuon = (2 * (lx + ly) - 2 * (cx + cy) + 2 * Math.Sqrt(cx * cx + cy * cy)) * lz + 2 * (dkx + dhx) * cz
                    Case Else
                        result.BeTong = lx * ly * lz + dkx * dhx * cz
                        result.VanKhuon = 2 * (lx + ly) * lz + 2 * (dkx + dhx) * cz
                End Select

            Case TYPE_STRIPFOUND
                ' Dải Móng Xiên hoặc Vát ngang: length_x, length_y, chieu_cao, lenght_x2, length_y2, hx, hy
                If v.Length < 9 Then Return Nothing
                Dim _LX1 As Double = v(0)
                Dim _LY1 As Double = v(1)
                Dim _H1 As Double = v(2)
                Dim _LX2 As Double = v(3)
                Dim _LY2 As Double = v(4)
                Dim _HX As Double = v(5)
                Dim _HY As Double = v(6)
                Dim num_daigs As Double = v(7)
                ' This follows the foundation formula, except that the pedestal is multiplied by
                ' the count in v(7) and the top of the truncated pyramid is (_HX+0.1)×(_HY+0.1).
                result.BeTong = (_LX1 * _LY1 * _H1) + (num_daigs * _HX * _HY * _LY2) + (_LX2 / 6 * ((_LX1 * _LY1) + (_LX1 + (_HX + 0.1)) * (_LY1 + (_HY + 0.1)) + (_HX + 0.1) * (_HY + 0.1)))
                result.VanKhuon = 2 * (_LX1 + _LY1) * _H1 + num_daigs * 2 * (_HX + _HY) * _LY2

            Case TYPE_GRADEBEAM
                ' Dầm móng
                If v.Length < 8 Then Return Nothing
                Dim _LX1 As Double = v(0)
                Dim _LY1 As Double = v(1)
                Dim _H1 As Double = v(2)
                Dim _LX2 As Double = v(3)
                Dim _LY2 As Double = v(4)
                Dim _HX As Double = v(5)
                Dim _HY As Double = v(6)
                result.BeTong = _LX1 * _H1 * _LY1
                ' Formwork is the cross-section perimeter 2×(_LX1+_H1) times the length _LY1.
                result.VanKhuon = 2 * (_LX1 + _H1) * _LY1
                result.Xay = _LX1 * (_LY2 + _H1 + _HX) * _LX2

            Case Else
                ' Không biết loại -> không tính
                Return Nothing

        End Select

        Return result
    End Function

End Module
