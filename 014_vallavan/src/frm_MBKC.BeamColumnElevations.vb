' Draws two elevation views of a beam-and-column frame and two beam schedule tables from the grid
' lists Liv_X, Liv_Y and Liv_H, then attaches a summary of frame quantities at pt. Grid and level
' positions come from column 2 of each list. Member sizes and offsets come from columns 3 to 5 of
' the following item. A triple loop visits every X bay, Y bay and storey, and draws through
' Addline1 and AddTextok relative to origins derived from pt and the total grid lengths. The two
' summary calls run only on the first pass, so they carry sizes read from item 1 of each list.
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' List cells are assigned straight to Decimal variables by implicit string conversion. Every
    ''' coordinate below is therefore in the same units as the list values, and no scaling happens
    ''' until the metre conversion near the end.
    ''' </summary>
    Sub vedam_vecot()

        ' Only an empty Liv_H returns quietly. An empty Liv_X or Liv_Y gives index Count - 1 = -1
        ' below, which throws and is shown by the handler.
        If Liv_H.Items.Count = 0 Then Exit Sub

        ' From here on, any statement that throws stops drawing and the error is shown. A cell
        ' that fails to convert is reported instead of being used as a stale or zero value.
        On Error GoTo loi_du_lieu

        '-------------------------------tong chiều dài trục X và trục Y , khai báo toạ độ
        Dim Xtong, Xdau, Ytong, Ydau, Htong, Hdau As Decimal
        Dim x, y, m As Decimal
        Dim a, b, c, k, l, p, q, r, z, vattu As Decimal
        Dim str, str1 As String

        ' Totals come from the last item and starting values from the first. For example, X
        ' positions 0, 6000 and 12000 give Xtong = 12000 and Xdau = 0.
        Xtong = CDec(Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text.ToString))
        Ytong = CDec(Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString))
        Htong = CDec(Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text.ToString))
        Xdau = CDec(Double.Parse(Liv_X.Items(0).SubItems(2).Text.ToString))
        Ydau = CDec(Double.Parse(Liv_Y.Items(0).SubItems(2).Text.ToString))
        Hdau = CDec(Double.Parse(Liv_H.Items(0).SubItems(2).Text.ToString))
        ' The X elevation is placed 10000 above the plan's top edge, and the Y elevation at the
        ' same height, shifted right by Xtong + 10000. With pt = (0,0), Xtong = 12000 and Ytong =
        ' 8000, the origins are (0,18000) and (22000,18000).
        x = CDec(pt.X)
        y = CDec(pt.Y + Ytong + 10000)
        a = CDec(pt.X + Xtong + 10000)
        p = y
        m = CDec(pt.X + Xtong + 10000)
        ' b is the table text origin, 500 below pt.Y + Ytong. c and k set the table grid origin
        ' 200 further left and down, so the text sits inside the grid cells.
        b = CDec(pt.Y + Ytong - 500)
        c = CDec(pt.X + Xtong + 10000 - 200)
        k = CDec(pt.Y + Ytong - 500 - 200)
        For i As Integer = 0 To Liv_X.Items.Count - 1
            For j As Integer = 0 To Liv_Y.Items.Count - 1
                For z1 As Integer = 0 To Liv_H.Items.Count - 1

                    ' The body needs item i+1, j+1 and z1+1, so it runs only while every index has
                    ' a next item. That gives (nX-1)(nY-1)(nH-1) passes; for example, 3, 2 and 4
                    ' items give 6 passes.
                    If i < Liv_X.Items.Count - 1 Then
                        If j < Liv_Y.Items.Count - 1 Then
                            If z1 < Liv_H.Items.Count - 1 Then
                                '-------------------------------------gan muc do ket cau
                                Dim Xi, Xi1, XdiZi1, XknTi1, Yj, Yj1, YdjZj1, YknTj1, hi, hi1, thT, zkhi1 As Decimal
                                ' Text cells convert implicitly here. Column 2 holds positions,
                                ' column 4 of X item i+1 the beam depth, and columns 3 and 5 of H
                                ' item z1+1 the column width and column offset used below.
                                Xi = Liv_X.Items(i).SubItems(2).Text
                                Xi1 = Liv_X.Items(i + 1).SubItems(2).Text
                                XdiZi1 = Liv_X.Items(i + 1).SubItems(4).Text
                                XknTi1 = Liv_X.Items(i + 1).SubItems(3).Text
                                hi = Liv_H.Items(z1).SubItems(2).Text
                                hi1 = Liv_H.Items(z1 + 1).SubItems(2).Text
                                thT = Liv_H.Items(z1 + 1).SubItems(3).Text
                                zkhi1 = Liv_H.Items(z1 + 1).SubItems(5).Text
                                '-----------------------------------tra toa do X----------------------------
                                Dim x0, x1, x2, x3, y0, y1, y2, y3 As Decimal
                                ' Beam top and bottom edges span between column faces. With Xi =
                                ' 0, Xi1 = 6000, thT = 300, zkhi1 = 150, hi1 = 3600 and XdiZi1 =
                                ' 500, the edges run from 150 to 5850 at heights 3600 and 3100.
                                x0 = Xi + thT - zkhi1
                                y0 = hi1
                                x1 = Xi1 - zkhi1
                                y1 = y0
                                x2 = x0
                                y2 = y0 - XdiZi1
                                x3 = x1
                                y3 = y2
                                ' These lines do not depend on j, so each X-elevation beam is
                                ' drawn again for every Y bay.
                                Addline1(x0, y0, x1, y1, "LA.TD", x, y)
                                Addline1(x2, y2, x3, y3, "LA.TD", x, y)
                                '-----------duong du lieu dim nguoc-------------
                                '--------------duong noi dim nguoc----------------
                                Addline1(Xdau - zkhi1, Htong, Xtong + thT - zkhi1, Htong, "LA.TD", x, y)
                                '-----------duong nguoc-------------------------
                                Addline1(Xdau - zkhi1 - 2000, Hdau, Xtong + thT - zkhi1 + 2000, Hdau, "LA.MC", x, y)
                                '------------------------------------------------khai norlazo toa do
                                Dim px0, py0, px1, py1, px2, py2, px3, py3 As Decimal
                                '-------------------------
                                px0 = Xi1 - zkhi1
                                ' This is the column at grid Xi1: left face at Xi1 - zkhi1, right
                                ' face thT further, rising from storey level hi to the beam
                                ' underside hi1 - XdiZi1. Continuing the example with hi = 0, the
                                ' faces are at 5850 and 6150, from 0 to 3100.
                                py0 = hi
                                px1 = px0
                                py1 = hi1 - XdiZi1
                                px2 = Xi1 + thT - zkhi1
                                py2 = py0
                                px3 = px2
                                py3 = py1
                                Addline1(px0, py0, px1, py1, "LA.BT", x, y)
                                Addline1(px2, py2, px3, py3, "LA.BT", x, y)
                                '-------dim dung ben canh----------------------
                                Addline1(Xi + thT - zkhi1, py2, Xi + thT - zkhi1, py3, "LA.BT", x, y)
                                ' Outer verticals at the first and last grid lines span the full
                                ' height from Hdau to Htong.
                                Addline1(Xdau - zkhi1, Hdau, Xdau - zkhi1, Htong, "LA.BT", x, y)
                                Addline1(Xtong + thT - zkhi1, Hdau, Xtong + thT - zkhi1, Htong, "LA.BT", x, y)
                                '-----------------bật ngược toạ độ y-----------------
                                Dim Yk, Yk1, YdkZk1, YknTk1, xk, xk1, thS As Decimal
                                ' YknTk1, xk, xk1 and thS read the same Liv_H cells as hi, hi1,
                                ' thT and zkhi1. The Y elevation therefore differs from the X one
                                ' only in its grid values and its origin (m, p).
                                Yk = Liv_Y.Items(j).SubItems(2).Text
                                Yk1 = Liv_Y.Items(j + 1).SubItems(2).Text
                                YdkZk1 = Liv_Y.Items(j + 1).SubItems(4).Text
                                YknTk1 = Liv_H.Items(z1).SubItems(2).Text
                                xk = Liv_H.Items(z1 + 1).SubItems(2).Text
                                xk1 = Liv_H.Items(z1 + 1).SubItems(3).Text
                                thS = Liv_H.Items(z1 + 1).SubItems(5).Text
                                '-----------------------------------tra toa do Y----------------------------
                                Dim x0s, x1s, x2s, x3s, y0s, y1s, y2s, y3s As Decimal
                                ' The construction is the same as the X beam edges, with Yk and
                                ' Yk1 as the horizontal grid positions.
                                x0s = Yk + xk1 - thS
                                y0s = xk
                                x1s = Yk1 - thS
                                y1s = y0s
                                x2s = x0s
                                y2s = y0s - YdkZk1
                                x3s = x1s
                                y3s = y2s
                                Addline1(x0s, y0s, x1s, y1s, "LA.TD", m, p)
                                Addline1(x2s, y2s, x3s, y3s, "LA.TD", m, p)
                                '-----------duong du lieu dim nguoc------------------------------
                                '--------------duong noi dim nguoc----------------
                                Addline1(Ydau - thS, Htong, Ytong + xk1 - thS, Htong, "LA.TD", m, p)
                                '-----------duong nguoc-------------------------
                                Addline1(Ydau - thS - 2000, Hdau, Ytong + xk1 - thS + 2000, Hdau, "LA.MC", m, p)
                                '------------------------------------------------khai norlazo toa do
                                Dim py0s, py1s, py2s, py3s, px0s, px1s, px2s, px3s As Decimal
                                '-------------------------
                                py0s = Yk1 - thS
                                ' In this block the py* names hold horizontal positions and the
                                ' px* names hold heights. They are passed to Addline1 in that
                                ' order, so the column lines come out vertical as in the X
                                ' elevation.
                                px0s = YknTk1
                                py1s = py0s
                                px1s = xk - YdkZk1
                                py2s = Yk1 + xk1 - thS
                                px2s = px0s
                                py3s = py2s
                                px3s = px1s
                                Addline1(py0s, px0s, py1s, px1s, "LA.BT", m, p)
                                Addline1(py2s, px2s, py3s, px3s, "LA.BT", m, p)
                                '-------dim dung ben canh----------------------
                                Addline1(Yk + xk1 - thS, px2s, Yk + xk1 - thS, px3s, "LA.BT", m, p)
                                Addline1(Ydau - thS, Hdau, Ydau - thS, Htong, "LA.BT", m, p)
                                Addline1(Ytong + xk1 - thS, Hdau, Ytong + xk1 - thS, Htong, "LA.BT", m, p)
                                '--------------------------------- dim ket cau
                                '-------------------------------------------xac dinh gia tri dam
                                Dim lat, kt, sl, sh, sh1 As Decimal
                                ' Column 0 of the last item is parsed as a number and used as a
                                ' count. Storeys are sh1 - 1, and beam counts multiply by that.
                                sl = CDec(Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(0).Text.ToString))
                                sh = CDec(Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(0).Text.ToString))
                                sh1 = CDec(Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(0).Text.ToString))
                                Dim ptyx, ptxz, ptIJz As Decimal
                                ' ptyx is column 4 and ptxz is column 3 of Y item j+1. The later
                                ' ptxz2 and ptyx2 read the same two cells with the names reversed.
                                ptyx = Liv_Y.Items(j + 1).SubItems(4).Text
                                ptxz = Liv_Y.Items(j + 1).SubItems(3).Text
                                Dim stt1, stt2 As String
                                stt1 = CStr(1)
                                stt2 = CStr(i + 2)
                                str = "DX" & CStr(1)
                                str1 = "DX" & CStr(i + 2)
                                ptIJz = Liv_X.Items(i + 1).SubItems(4).Text
                                kt = Liv_X.Items(i + 1).SubItems(3).Text
                                ' For example, sl = 4 and sh1 = 4 give soluong = "12": beams per
                                ' storey line times storeys.
                                Dim soluong As String = CStr((sl) * (sh1 - 1))
                                Dim n, m0, n1, k0, m1 As Integer
                                ' m0 is the y of the first data row and n the header row. k0 is
                                ' the text height, also written literally as 250. m1 and n1 are
                                ' column x offsets, alongside the literal 4000 and 5500.
                                m0 = 600
                                n = 1200
                                k0 = 250
                                m1 = 1000
                                n1 = 2500
                                'tieu de
                                AddTextok(0, 1200, "STT", 250, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(0, m0, stt1, k0, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(0, -600 * i, stt2, k0, "LA.TEXT", 0.7, 0, m, b)
                                '------
                                AddTextok(m1, 1200, "TÊN DẦM", k0, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(m1, m0, str, 250, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(m1, -600 * i, str1, 250, "LA.TEXT", 0.7, 0, m, b)
                                '-----------------------
                                AddTextok(n1, n, "Bdam", k0, "LA.TEXT", 0.7, 0, m, b)
                                ' The DX1 row is written again on every pass with the current
                                ' pass's kt and ptIJz, adding another text each time.
                                AddTextok(n1, m0, CStr(kt), 250, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(n1, -600 * i, CStr(kt), k0, "LA.TEXT", 0.7, 0, m, b)
                                '-----------------------------
                                AddTextok(4000, n, "Hdam", k0, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(4000, m0, CStr(ptIJz), k0, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(4000, -600 * i, CStr(ptIJz), k0, "LA.TEXT", 0.7, 0, m, b)
                                'sl
                                AddTextok(5500, 1200, "  SL", 250, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(5500, 600, soluong, 250, "LA.TEXT", 0.7, 0, m, b)
                                AddTextok(5500, -600 * i, soluong, 250, "LA.TEXT", 0.7, 0, m, b)
                                've line
                                Addline1(0, 600, 7000, 600, "LA.BT", c, k)
                                Addline1(0, -600 * i, 7000, -600 * i, "LA.BT", c, k)
                                Addline1(0, 1200, 7000, 1200, "LA.BT", c, k)
                                Addline1(0, 1800, 7000, 1800, "LA.BT", c, k)
                                Addline1(0, 1800, 0, -600 * sl + 1200, "LA.BT", c, k)
                                Addline1(1000, 1800, 1000, -600 * sl + 1200, "LA.BT", c, k)
                                Addline1(2500, 1800, 2500, -600 * sl + 1200, "LA.BT", c, k)
                                Addline1(4000, 1800, 4000, -600 * sl + 1200, "LA.BT", c, k)
                                Addline1(5500, 1800, 5500, -600 * sl + 1200, "LA.BT", c, k)
                                Addline1(7000, 1800, 7000, -600 * sl + 1200, "LA.BT", c, k)
                                'ke ve theo dang doc
                                Dim str3, str4 As String
                                ' The Y table repeats the X layout 10000 to the right. Its rows
                                ' follow j, its labels use DY, and its grid bottom uses sh.
                                str3 = "DY" & CStr(1)
                                str4 = "DY" & CStr(j + 2)
                                Dim ptxz2, ptyx2 As Decimal
                                ' ptyx2 (column 3) fills the Bdam column and ptxz2 (column 4)
                                ' fills Hdam, matching bdam_y and the depth behind hdam_y below.
                                ptxz2 = Liv_Y.Items(j + 1).SubItems(4).Text
                                ptyx2 = Liv_Y.Items(j + 1).SubItems(3).Text
                                Dim sl2 As String = CStr((sh) * (sh1 - 1))
                                'ket
                                AddTextok(0, 1200, "STT", 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(0, m0, CStr(1), k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(0, -600 * j, CStr(j + 2), k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(m1, 1200, "TÊN DẦM", k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(m1, m0, str3, 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(m1, -600 * j, str4, 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                'bdam
                                AddTextok(n1, 1200, "Bdam", k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(n1, m0, CStr(ptyx2), 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(n1, -600 * j, CStr(ptyx2), k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                'hdam
                                AddTextok(4000, n, "Hdam", k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(4000, m0, CStr(ptxz2), k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(4000, -600 * j, CStr(ptxz2), k0, "LA.TEXT", 0.7, 0, m + 10000, b)
                                'sl
                                AddTextok(5500, 1200, "  SL", 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(5500, 600, sl2, 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                AddTextok(5500, -600 * j, sl2, 250, "LA.TEXT", 0.7, 0, m + 10000, b)
                                've
                                Addline1(0, 600, 7000, 600, "LA.BT", c + 10000, k)
                                Addline1(0, -600 * j, 7000, -600 * j, "LA.BT", c + 10000, k)
                                Addline1(0, 1200, 7000, 1200, "LA.BT", c + 10000, k)
                                Addline1(0, 1800, 7000, 1800, "LA.BT", c + 10000, k)
                                Addline1(0, 1800, 0, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                Addline1(1000, 1800, 1000, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                Addline1(2500, 1800, 2500, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                Addline1(4000, 1800, 4000, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                Addline1(5500, 1800, 5500, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                Addline1(7000, 1800, 7000, -600 * sh + 1200, "LA.BT", c + 10000, k)
                                '-----------vat tu------------------------
                                Dim sotang, Lx_tong, Ly_tong, bsan As Decimal
                                ' Totals add one member width to each grid length: Lx_tong uses Y
                                ' column 3 and Ly_tong uses X column 3. The slab thickness bsan =
                                ' 120 is subtracted from beam depths, so ptIJz = 500 gives hdam_x
                                ' = "380".
                                sotang = sh1 - 1
                                Lx_tong = Xtong + ptyx2
                                Ly_tong = Ytong + kt
                                bsan = 120
                                Dim sldam_y, Lx_s, bdam_y, hdam_y, sldam_x, Ly_s, bdam_x, hdam_x As String
                                sldam_y = CStr((sh) * (sh1 - 1))
                                Lx_s = CStr(Lx_tong)
                                bdam_y = CStr(ptxz)
                                hdam_y = CStr(ptyx - bsan)
                                sldam_x = CStr((sl) * (sh1 - 1))
                                Ly_s = CStr(Ly_tong)
                                bdam_x = CStr(kt)
                                hdam_x = CStr(ptIJz - bsan)
                                Dim slcot, Hcot, tiet_b, tiet_h As Decimal
                                ' slcot is columns per floor times storeys; for example, sh = 4,
                                ' sl = 3 and sh1 = 4 give 36. Hcot re-reads the last H level, so
                                ' it equals Htong.
                                slcot = (sh) * (sl) * (sh1 - 1)
                                Hcot = CDec(Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text.ToString))
                                tiet_b = CDec(Liv_H.Items(z1 + 1).SubItems(3).Text)
                                tiet_h = CDec(Liv_H.Items(z1 + 1).SubItems(4).Text)

                                ' The 16 fields are joined with "^" in a fixed order, from sotang
                                ' to tiet_h. Inserting or moving a field shifts the position of
                                ' every later one.
                                Dim giatri As String = CStr(sotang) & "^" & CStr(Lx_tong) & "^" & CStr(Ly_tong) & "^" & CStr(bsan) & "^" & sldam_y & "^" & Lx_s & "^" & bdam_y & "^" & hdam_y & "^" & sldam_x & "^" & Ly_s & "^" & bdam_x & "^" & hdam_x & "^" & _
                                                       CStr(slcot) & "^" & CStr(Hcot) & "^" & CStr(tiet_b) & "^" & CStr(tiet_h)
                                ' Only the first pass attaches the entity at pt.
                                If i = 0 AndAlso j = 0 AndAlso z1 = 0 Then
                                    ' Because i = j = z1 = 0 here, the string carries member sizes
                                    ' from item 1 of each list.
                                    Add_Line_Xdata_MAT_BANG_KET_CAU(0, 0, 1, 0, giatri, pt.X, pt.Y)
                                End If

                                Dim LXm, LYm, Bsm, LXm2, BDYm, HDYm, LYm2, BDXm, HDXm, Hcotm, TBm, THm As Decimal
                                ' Millimetre values become metres; for example, Lx_tong = 18300
                                ' gives 18.3. LXm2 goes through the string Lx_s and CDbl, and for
                                ' ordinary values it ends equal to LXm.
                                LXm = Lx_tong / 1000
                                LYm = Ly_tong / 1000
                                Bsm = bsan / 1000
                                LXm2 = CDbl(Lx_s) / 1000
                                BDYm = CDbl(bdam_y) / 1000
                                HDYm = CDbl(hdam_y) / 1000
                                LYm2 = CDbl(Ly_s) / 1000
                                BDXm = CDbl(bdam_x) / 1000
                                HDXm = CDbl(hdam_x) / 1000
                                Hcotm = Hcot / 1000
                                TBm = tiet_b / 1000
                                THm = tiet_h / 1000

                                If i = 0 AndAlso j = 0 AndAlso z1 = 0 Then
                                    ' This uses the same first-pass guard, so the metre values
                                    ' from later passes are computed but not passed on. Beam
                                    ' counts go in as strings and slcot as a Decimal.
                                    Add_PL_Xdata_KL_MBKC(0, 0, 1, 0, pt.X, pt.Y, sotang, LXm, LYm, Bsm, sldam_y, LXm2, BDYm, HDYm, _
                                                         sldam_x, LYm2, BDXm, HDXm, slcot, Hcotm, TBm, THm)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Next
        ' Exit Sub stops a normal finish from falling through into the error label.
        Exit Sub
loi_du_lieu:
        ' The error message is shown and the sub ends without Resume. Lines and texts added before
        ' the failing statement stay in the drawing.
        MsgBox(Err.Description)
    End Sub
End Class
