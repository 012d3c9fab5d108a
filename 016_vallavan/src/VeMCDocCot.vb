' Draws an elevation of a multi-storey column with its reinforcement into the active AutoCAD
' drawing. The MCC_SXCAD command asks for an insertion point, builds a fixed list of per-storey
' column data and hands it to bwj. bwj stacks the storeys upward from that point and calls Ve1Cot
' once per storey. Each Ve1Cot call receives the first, current, next and last storey, so its
' geometry can depend on its neighbours. That geometry covers the beam stubs at the top, the bar
' ends that bend into the next column, starter bars drawn only on the first storey, and the top
' cap drawn only on the last.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports Line = Autodesk.AutoCAD.DatabaseServices.Line
Imports Circle = Autodesk.AutoCAD.DatabaseServices.Circle
Imports Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline
Imports Solid = Autodesk.AutoCAD.DatabaseServices.Solid


Imports blkRef = Autodesk.AutoCAD.DatabaseServices.BlockReference
Imports txt = Autodesk.AutoCAD.DatabaseServices.DBText

Imports Table = Autodesk.AutoCAD.DatabaseServices.Table
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports sxcad.mdl_setup_sxcad
Imports sxcad.mdl_setup_sxcad_save_val

Public Class VeMCDocCot
    ''' <summary>
    ''' Sample input: four storeys sharing one member name, count, splice type and lap factors. Only
    ''' the height, section and bar data change from storey to storey.
    ''' </summary>
    <CommandMethod("MCC_SXCAD")>
    Public Sub VeNhieuMCDocCot_cmd()

        ' Stores the picked point in the shared mdl_ve.pt, which is then passed to bwj as the base
        ' of the first storey.
        mdl_ve.ChonDiemChen(Point3d.Origin, mdl_ve.pt, New String() {"Chọn vị trí đặt cột đầu tiên..."})

        Dim TenCK As String = "C1"
        Dim SLCK As Double = 2
        Dim KieuNoi As Double = 1
        Dim CotGiua As Boolean = True
        Dim DNoi As Double = 40
        Dim L2DoanNoi As Double = 10
        ' List order is bottom to top. bwj places item 0 at the picked point and each later item
        ' directly above the one before it.
        Dim DanhSachCot As List(Of CotDocInfo) = New List(Of CotDocInfo) From {
            New CotDocInfo With {.Htang = 3900, .Xcot = 500, .Ycot = 450, .Hdam = 400, .Hsan = 100, .fa = 20, .fabs = 18, .slfax = 4, .slfay = 4, .faDai = 8, .Adai2Dau = 100, .AdaiGiua = 150, .AdaiBS = 200, .TenCK = TenCK, .SLCK = SLCK, .KieuNoi = KieuNoi, .CotGiua = CotGiua, .DNoi = DNoi, .L2DoanNoi = L2DoanNoi},
            New CotDocInfo With {.Htang = 3500, .Xcot = 400, .Ycot = 440, .Hdam = 400, .Hsan = 100, .fa = 22, .fabs = 18, .slfax = 4, .slfay = 4, .faDai = 8, .Adai2Dau = 120, .AdaiGiua = 160, .AdaiBS = 200, .TenCK = TenCK, .SLCK = SLCK, .KieuNoi = KieuNoi, .CotGiua = CotGiua, .DNoi = DNoi, .L2DoanNoi = L2DoanNoi},
            New CotDocInfo With {.Htang = 3300, .Xcot = 400, .Ycot = 440, .Hdam = 400, .Hsan = 100, .fa = 22, .fabs = 18, .slfax = 4, .slfay = 4, .faDai = 8, .Adai2Dau = 120, .AdaiGiua = 160, .AdaiBS = 200, .TenCK = TenCK, .SLCK = SLCK, .KieuNoi = KieuNoi, .CotGiua = CotGiua, .DNoi = DNoi, .L2DoanNoi = L2DoanNoi},
            New CotDocInfo With {.Htang = 3000, .Xcot = 300, .Ycot = 440, .Hdam = 400, .Hsan = 100, .fa = 22, .fabs = 18, .slfax = 4, .slfay = 4, .faDai = 8, .Adai2Dau = 120, .AdaiGiua = 160, .AdaiBS = 200, .TenCK = TenCK, .SLCK = SLCK, .KieuNoi = KieuNoi, .CotGiua = CotGiua, .DNoi = DNoi, .L2DoanNoi = L2DoanNoi}
        }
        ' The scale is the text height divided by 2.5. Ve1Cot multiplies it back by 2.5 for label
        ' spacing and by 5 for the dimension setting.
        Dim tyle As Double = mdl_setup_sxcad.caochu_MD() / 2.5
        bwj(DanhSachCot, mdl_ve.pt, tyle)
    End Sub

    ''' <summary>
    ''' Draws storeys in list order, inside one document lock. An empty list throws at
    ''' DanhSachCot(0) before anything is drawn.
    ''' </summary>
    Shared Sub bwj(ByVal DanhSachCot As List(Of CotDocInfo), pt As Point3d, tyle As Double)
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        Using lock = EDs.DOC.LockDocument
            ' The shared exit flag is checked after setup, so the whole drawing can be skipped
            ' without touching the database.
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim deltaY As Double = 0
            Dim cotDau = DanhSachCot(0)
            Dim cotCuoi = DanhSachCot.Last
            For i As Integer = 0 To DanhSachCot.Count - 1
                Dim cot = DanhSachCot(i)
                ' The top storey gets Nothing here. Ve1Cot relies on the cotCuoi identity check,
                ' not on this Nothing, to pick its top-storey branch.
                Dim cotTangSau As CotDocInfo = Nothing
                If i < DanhSachCot.Count - 1 Then
                    cotTangSau = DanhSachCot(i + 1)
                End If
                ' Both branches leave deltaX at 0, so every storey's splice detail lines up in the
                ' same column.
                Dim deltaX As Double = 0
                If (i + 1) Mod 2 = 0 Then
                    deltaX = 0
                End If
                Ve1Cot(cotDau, cot, cotTangSau, cotCuoi, deltaX, pt.X, pt.Y + deltaY, tyle)
                ' Each storey's base is the previous base plus its own Htang. With the sample data
                ' the bases are at 0, 3900, 7400 and 10700 above the picked point.
                deltaY += cot.Htang
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Draws one storey in local coordinates (x, y from 0) that are shifted by X, Y. cotDau fixes
    ''' the dimension and splice-detail positions for all storeys. cotTangSau supplies the width and
    ''' bar size at the next floor. cotCuoi is compared by reference to choose the top-storey
    ''' geometry.
    ''' </summary>
    Shared Sub Ve1Cot(
        ByVal cotDau As CotDocInfo,
    ByVal cot As CotDocInfo,
    ByVal cotTangSau As CotDocInfo,
    ByVal cotCuoi As CotDocInfo,
    ByVal deltaX As Double, ByVal X As Double,
          ByVal Y As Double, tyle As Double)

        Dim kc As Double = tyle * 2.5
        ' Sets the shared dimension value before any AddDimSXC or kc2dim call below.
        sxc_2Dim1 = 5 * tyle
        Using lock = EDs.DOC.LockDocument
            Dim TenCK As String = cot.TenCK
            Dim SLCK As Double = cot.SLCK
            Dim KieuNoi As Double = cot.KieuNoi ' 1.liên tục qua 1 tầng, 2 mỗi tầng theo 1 nút, 3 liên tục không đoạn bắt đầu dưới chân, nghỉ trên trần
            Dim CotGiua As Boolean = cot.CotGiua
            Dim DNoi As Double = cot.DNoi
            Dim L2DoanNoi As Double = cot.L2DoanNoi
            Dim Htang As Double = cot.Htang
            Dim Xcot As Double = cot.Xcot
            Dim Ycot As Double = cot.Ycot
            Dim Hdam As Double = cot.Hdam
            Dim Hsan As Double = cot.Hsan
            Dim fa As Double = cot.fa
            Dim fabs As Double = cot.fabs
            Dim slfax As Double = cot.slfax
            Dim slfay As Double = cot.slfay
            Dim faDai As Double = cot.faDai
            Dim Adai2Dau As Double = cot.Adai2Dau
            ' A zero or negative base spacing falls back to the end-zone spacing. The sample data
            ' never sets AdaiChan, so its bottom label shows Adai2Dau.
            Dim AdaiChan As Double = If(cot.AdaiChan > 0, cot.AdaiChan, Adai2Dau)

            Dim AdaiGiua As Double = cot.AdaiGiua
            Dim AdaiBS As Double = cot.AdaiBS

            ' Bar mark strings. ba starts as "1a" and is reset to "1" for splice types 3 and
            ' other, so those types label both bar lines alike.
            Dim ai As String = "2"
            Dim b1 As String = "1"
            Dim ba As String = "1a"

            ' Equals 2*(slfax+slfay) minus the 4 corners counted twice. With 4 and 4 this gives
            ' 12, and half of it (6) is passed to the longitudinal-bar routines.
            Dim chuvi_thep_dai As Double = 2 * (slfax + slfay) - 4
            Dim BV As Double = bv_thep()

            ' Top tie zone is a sixth of the clear height, rounded up to 10. For 3900 and 400 this
            ' is 3500/6 = 583.3, rounded up to 590.
            Dim Adoan2 As Double = Math.Ceiling((Htang - Hdam) / 6 / 10) * 10
            Dim Adoan As Double = Adoan2
            ' The bottom tie zone depends on the splice type. Type 3 uses the larger of fa*DNoi
            ' and Adoan2, e.g. max(800, 590) = 800. Type 1 covers two laps plus the stagger:
            ' 2*20*40 + ceil(10*20/10)*10 = 1800. Other types keep Adoan2.
            If KieuNoi = 3 Then
                Adoan = Math.Max(fa * DNoi, Adoan2)
            ElseIf KieuNoi = 1 Then
                Adoan = 2 * fa * DNoi + Math.Ceiling(L2DoanNoi * fa / 10) * 10
            End If

            ' The width of the column above, used for the gap in the beam top line and the bar
            ' bend points. The top storey uses its own width.
            Dim XcotBS As Double = cot.Xcot
            If Not cotTangSau Is Nothing Then
                XcotBS = cotTangSau.Xcot
            End If

            Dim x1, y1, x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7, x8, y8, x9, y9, x10, y10, x11, y11, x12, y12, x13, y13 As Double
            Dim xDimTrai, xDimPhai, xDim As Double
            ' A centred column is drawn on x = 0, which puts its faces at ±Xcot/2. Otherwise its
            ' left face sits on x = 0. Beam stubs reach 200 past each face either way.
            If CotGiua Then
                x1 = 0 : x2 = -Xcot / 2 : x3 = x2 : x4 = x2 - 200 : x5 = x4 : x6 = x4 : x7 = x1 - XcotBS / 2 : x8 = x1 + XcotBS / 2 : x9 = Xcot / 2 + 200 : x10 = x9 : x11 = x9 : x12 = Xcot / 2 : x13 = x12

                ' Left and right dimension bases come from the first storey's width, not the
                ' current one, so the dimension lines stay straight across storeys of different
                ' widths.
                xDimTrai = -cotDau.Xcot / 2 - 200
                xDimPhai = cotDau.Xcot / 2 + 200
                xDim = xDimPhai + kc2dim() + cotDau.Xcot / 2
            Else
                x1 = -Xcot / 2 : x2 = 0 : x3 = x2 : x4 = x2 - 200 : x5 = x4 : x6 = x4 : x7 = x2 : x8 = x2 + XcotBS : x9 = x2 + Xcot + 200 : x10 = x9 : x11 = x9 : x12 = x2 + Xcot : x13 = x12

                xDimTrai = -200
                xDimPhai = cotDau.Xcot + 200
                xDim = xDimPhai + kc2dim() + cotDau.Xcot / 2
            End If

            ' Heights: y3 is the beam soffit, y5 the slab underside and y6 the storey top. Points
            ' 7 to 9 lie on the top line, and points 10 to 13 run back down the right face.
            y1 = 0 : y2 = 0 : y3 = Htang - Hdam : y4 = y3 : y5 = Htang - Hsan : y6 = Htang : y7 = y6 : y8 = y6 : y9 = y6 : y10 = y5 : y11 = y3 : y12 = y3 : y13 = 0
            ' Beam stubs, break lines and hidden slab/beam edges are drawn only when a beam depth
            ' is given. On lower storeys, the top line leaves a gap between x7 and x8 where the
            ' next column passes through.
            If Hdam > 0 Then
                Addline1(x3, y3, x4, y4, LA_BT, X, Y, Nothing) : mdl_ve.NetCatY(x4, y4, x6, y6, LA_KHAC, 30.0, X, Y)
                If Not cot Is cotCuoi Then
                    Addline1(x6, y6, x7, y7, LA_BT, X, Y, Nothing)
                End If
                Addline_hidden(x3, y3, x3, y5, LA_TRUC, "ByLayer", 5, X, Y)
                Addline_hidden(x3, y5, x5, y5, LA_TRUC, "ByLayer", 5, X, Y)
                If Not cot Is cotCuoi Then
                    Addline_hidden(x7, y7, x8, y8, LA_TRUC, "ByLayer", 5, X, Y)
                End If
                Addline_hidden(x12, y12, x12, y10, LA_TRUC, "ByLayer", 5, X, Y)
                Addline_hidden(x12, y10, x10, y10, LA_TRUC, "ByLayer", 5, X, Y)
                If Not cot Is cotCuoi Then
                    Addline1(x8, y8, x9, y9, LA_BT, X, Y, Nothing)
                End If
                mdl_ve.NetCatY(x11, y11, x9, y9, LA_KHAC, 30.0, X, Y)
                Addline1(x12, y12, x11, y11, LA_BT, X, Y, Nothing)
            End If
            ' Column faces run only from the base up to the beam soffit. The part inside the beam
            ' is covered by the hidden lines above.
            Addline1(x2, y2, x3, y3, LA_BT, X, Y, Nothing)
            Addline1(x12, y12, x13, y13, LA_BT, X, Y, Nothing)

            ' Adds a 3D box of Xcot by Ycot by the clear height (y3 - y2) for the column body,
            ' tagged with the member name and count.
            cmd_Khoi3D.HinhHopChuNhat(X, Y, "", LA_BT, x13 - x2, Ycot, y3 - y2, "MC", mdl_khoi3Ds.Khoi3dCotVuong, 1, SLCK, TenCK, SLCK)

            ' Longitudinal bar points are inset by the cover BV. y16 and y17 bound the bottom and
            ' top tie zones, and y18 is the last tie level below the soffit.
            Dim x14 As Double = x2 + BV, y14 As Double = y2
            Dim x15 As Double = x14, y15 As Double = y2 + BV
            Dim x16 As Double = x14, y16 As Double = y2 + Adoan
            Dim x17 As Double = x14, y17 As Double = y3 - Adoan2
            Dim x18 As Double = x14, y18 As Double = y3 - BV
            ' On lower storeys the bar ends bend to the next column's faces at the top, inset by
            ' BV, so the bars enter the narrower or wider column above.
            Dim x19 As Double = x7 + BV, y19 As Double = y7
            Dim x20 As Double = x8 - BV, y20 As Double = y8
            Dim x21 As Double = x12 - BV, y21 As Double = y18

            ' On the top storey the bars stop BV below the top and turn inward to just past the
            ' column centre. The beam top line is drawn across as one piece.
            If cot Is cotCuoi Then
                x18 = x14 : y18 = y7 - BV
                x19 = x12 - Xcot / 2 - BV / 2 : y19 = y7 - BV
                x20 = x3 + Xcot / 2 + BV / 2 : y20 = y8 - BV
                x21 = x12 - BV : y21 = y7 - BV
                Addline1(x6, y6, x9, y9, LA_BT, X, Y, Nothing)
            End If

            Dim x22 As Double = x12 - BV, y22 As Double = y17
            Dim x23 As Double = x12 - BV, y23 As Double = y16
            Dim x24 As Double = x12 - BV, y24 As Double = y15
            Dim x25 As Double = x12 - BV, y25 As Double = y14

            ' Left and right longitudinal bars each pass through four points: base, cover level,
            ' top tie level, then the bend point set above.
            AddPL4(x14, y14, x15, y15, x18, y18, x19, y19, LA_TC, 0, False, X, Y, Nothing)
            AddPL4(x25, y25, x24, y24, x21, y21, x20, y20, LA_TC, 0, False, X, Y, Nothing)

            ' Tie sections are placed at four levels: just above the base, the top of the bottom
            ' zone, the bottom of the top zone, and just below the soffit. Each is sized to the
            ' section minus cover on both sides.
            mdl_thep_thay_doi_chieu_dai.AddTH14Dai(X, Y, x15, y15, Xcot - 2 * BV, Ycot - 2 * BV, TenCK, SLCK, ai, faDai, 1, "MIVELIA.MBD.TCT.MC")
            mdl_thep_thay_doi_chieu_dai.AddTH14Dai(X, Y, x16, y16, Xcot - 2 * BV, Ycot - 2 * BV, TenCK, SLCK, ai, faDai, 1, "MIVELIA.MBD.TCT.MC")
            mdl_thep_thay_doi_chieu_dai.AddTH14Dai(X, Y, x17, y17, Xcot - 2 * BV, Ycot - 2 * BV, TenCK, SLCK, ai, faDai, 1, "MIVELIA.MBD.TCT.MC")
            mdl_thep_thay_doi_chieu_dai.AddTH14Dai(X, Y, x18, y3 - BV, Xcot - 2 * BV, Ycot - 2 * BV, TenCK, SLCK, ai, faDai, 1, "MIVELIA.MBD.TCT.MC")

            ' A vertical line through the section centre, with a 40-unit diagonal tick at each of
            ' the four tie levels, marks the tie zones that the labels below refer to.
            Addline1((x24 - x15) / 2 + x15, y15, (x24 - x15) / 2 + x15, y3 - BV, LA_KHAC, X, Y, Nothing)
            Addline1((x24 - x15) / 2 + x15 - 20, y15 + 20, (x24 - x15) / 2 + x15 + 20, y15 - 20, LA_KHAC, X, Y, Nothing)
            Addline1((x24 - x15) / 2 + x15 - 20, y16 + 20, (x24 - x15) / 2 + x15 + 20, y16 - 20, LA_KHAC, X, Y, Nothing)
            Addline1((x24 - x15) / 2 + x15 - 20, y17 + 20, (x24 - x15) / 2 + x15 + 20, y17 - 20, LA_KHAC, X, Y, Nothing)
            Addline1((x24 - x15) / 2 + x15 - 20, y3 - BV + 20, (x24 - x15) / 2 + x15 + 20, y3 - BV - 20, LA_KHAC, X, Y, Nothing)

            ' Each label sits at the middle of its zone, and %%c is the AutoCAD diameter code.
            ' With faDai 8, the middle label reads %%c8a150 on the first storey.
            mdl_MongDonNew.KyHieuFaL((x24 - x15) / 2 + x15, (y16 - y15) / 2 + y15, 0, 140, "%%c" & faDai & "a" & AdaiChan, ai, X, Y, kc)
            mdl_MongDonNew.KyHieuFaL((x24 - x15) / 2 + x15, (y17 - y16) / 2 + y16, 0, 140, "%%c" & faDai & "a" & AdaiGiua, ai, X, Y, kc)
            mdl_MongDonNew.KyHieuFaL((x24 - x15) / 2 + x15, (y3 - BV - y17) / 2 + y17, 0, 140, "%%c" & faDai & "a" & Adai2Dau, ai, X, Y, kc)


            ' Left dimension chain from top to bottom: beam depth (only when one is given), top
            ' zone, middle zone, bottom zone.
            If Hdam > 0 Then AddDimSXC(xDimTrai - kc2dim(), y6, xDimTrai - kc2dim(), y4, xDimTrai - kc2dim() * 2, 0.0, 90.0, X, Y, 0)
            AddDimSXC(xDimTrai - kc2dim(), y4, xDimTrai - kc2dim(), y17, xDimTrai - kc2dim() * 2, 0.0, 90.0, X, Y, 0)
            AddDimSXC(xDimTrai - kc2dim(), y17, xDimTrai - kc2dim(), y16, xDimTrai - kc2dim() * 2, 0.0, 90.0, X, Y, 0)
            AddDimSXC(xDimTrai - kc2dim(), y16, xDimTrai - kc2dim(), y2, xDimTrai - kc2dim() * 2, 0.0, 90.0, X, Y, 0)

            Dim y52 As Double
            ' Ten bar diameters (200 for fa 20), passed only to the top-storey AddTH6 and
            ' AddTH6_CoChai calls.
            Dim so_doan As Double = 10 * fa
            Dim laCotCuoi As Boolean = cot Is cotCuoi
            ' Stagger length between the two splice groups, rounded up to 10. It is 200 for fa 20
            ' and 220 for fa 22.
            Dim Lnoi2 As Double = Math.Ceiling(L2DoanNoi * fa / 10) * 10
            Dim x9a1 As Double
            Dim x90, x91, x95, x96, y64, y65, y67, y94, y9b, y9c, y9e As Double
            ' Sets the splice-detail levels on two bar lines at x90 and x91, which sit right of
            ' the column and are spaced half the first storey's width apart. y52 to y9e is the b1
            ' bar and y94 to y9b is the ba bar. y65, y67, y64 and y94 are the dimension points.
            Select Case KieuNoi
                ' Splice at the floor. For the first storey the dimension points are 0, 800, 1000
                ' and 1800. Above the top, the bars extend by the next storey's lap, using its fa.
                Case 1
                    y65 = y2
                    y52 = y2
                    y67 = y2 + fa * DNoi
                    y64 = y2 + 2 * fa * DNoi + Lnoi2
                    x90 = xDimPhai + kc2dim() + deltaX
                    x95 = x90 - 2 * bv_thep()
                    x91 = xDimPhai + kc2dim() + cotDau.Xcot / 2 + deltaX
                    x96 = x91 - 2 * bv_thep()

                    ' On the top storey both bars end BV below the top. y94 and y9c are set from
                    ' the top storey's own bar size.
                    If laCotCuoi Then
                        y9e = y7 - bv_thep()
                        y94 = y2 - cotCuoi.fa * DNoi - Lnoi2
                        y9c = y2 + cotCuoi.fa * DNoi + Lnoi2
                        y9b = y7 - bv_thep()
                    Else
                        y9e = y7 + cotTangSau.fa * DNoi
                        y94 = y2 + fa * DNoi + Lnoi2
                        y9b = y7 + 2 * cotTangSau.fa * DNoi + Math.Ceiling(L2DoanNoi * cotTangSau.fa / 10) * 10
                    End If
                ' Splice at mid-height. For the first storey, y52 = 1950 - 800 - 100 = 1050, y67 =
                ' 1850, y94 = 2050 and y64 = 2850.
                Case 2
                    y65 = y2
                    y52 = y2 + 0.5 * Htang - fa * DNoi - 0.5 * Lnoi2
                    y64 = y2 + 0.5 * Htang + fa * DNoi + 0.5 * Lnoi2
                    y67 = y2 + 0.5 * Htang - 0.5 * Lnoi2
                    x90 = xDimPhai + kc2dim() + deltaX
                    x95 = x90 - 2 * bv_thep()
                    x91 = xDimPhai + kc2dim() + cotDau.Xcot / 2 + deltaX
                    x96 = x91 - 2 * bv_thep()

                    If laCotCuoi Then
                        y9e = y7 - bv_thep()
                        y9c = y2 + 0.5 * cotCuoi.Htang + 0.5 * Lnoi2
                        y94 = y2 - 0.5 * cotCuoi.Htang - 0.5 * Lnoi2
                        y9b = y7 - bv_thep()
                        y52 = y2 - 0.5 * cotCuoi.Htang + fa * DNoi + 0.5 * Lnoi2
                    Else
                        y94 = y2 + 0.5 * Htang + 0.5 * Lnoi2
                        ' The next storey's mid-height splice points are measured from this
                        ' storey's top, using that storey's height and bar size.
                        y9b = y7 + 0.5 * cotTangSau.Htang + cotTangSau.fa * DNoi + 0.5 * Math.Ceiling(L2DoanNoi * cotTangSau.fa / 10) * 10
                        y9e = y7 + 0.5 * cotTangSau.Htang - 0.5 * Math.Ceiling(L2DoanNoi * cotTangSau.fa / 10) * 10
                    End If
                ' Both bars start at the floor with a single lap of fa*DNoi, so y67 and y64
                ' coincide. Above the top, both reach one lap into the next storey.
                Case 3
                    y65 = y2
                    y52 = y2
                    y67 = y2 + fa * DNoi
                    y64 = y67
                    x90 = xDimPhai + kc2dim() + deltaX
                    x95 = x90 - 2 * bv_thep()
                    x91 = xDimPhai + kc2dim() + cotDau.Xcot / 2 + deltaX
                    x96 = x91 - 2 * bv_thep()

                    If laCotCuoi Then
                        y9e = y7 - bv_thep()
                        y94 = y2
                        y9c = y2
                        y9b = y9e
                    Else
                        y9e = y7 + cotTangSau.fa * DNoi
                        y94 = y2
                        y9b = y9e
                    End If
                    ba = b1
                ' Any other KieuNoi value puts the splice at half of (height + one lap), and both
                ' bars share y52 and y67.
                Case Else
                    y65 = y2
                    y67 = y2 + 0.5 * (Htang + fa * DNoi)
                    y64 = y67

                    x90 = xDimPhai + kc2dim() + deltaX
                    x95 = x90 - 2 * bv_thep()
                    x91 = xDimPhai + kc2dim() + cotDau.Xcot / 2 + deltaX
                    x96 = x91 - 2 * bv_thep()

                    If laCotCuoi Then
                        y9e = y7 - bv_thep()
                        y52 = y2 - 0.5 * (cotCuoi.Htang - cotCuoi.fa * DNoi)
                        y94 = y52 : y9b = y9e
                    Else
                        y52 = y2 + 0.5 * (Htang - fa * DNoi)
                        y9e = y7 + 0.5 * (cotTangSau.Htang + cotTangSau.fa * DNoi)
                        y94 = y52 : y9b = y9e
                    End If
                    ba = b1
            End Select

            ' Offset for the starter bars and for the crank, equal to two cover widths.
            x9a1 = 2 * BV
            ' Starter bars are drawn only for the first storey. They run from the base up to the
            ' end of each lap, offset right of the splice lines.
            If cot Is cotDau Then Addline1(x95 + x9a1, y65, x95 + x9a1, y67, LA_TC, X, Y, Nothing)
            If cot Is cotDau Then Addline1(x96 + x9a1, y65, x96 + x9a1, y64, LA_TC, X, Y, Nothing)
            If laCotCuoi Then
                ' When the shared cranked-bar flag is set, each bar steps across by 2BV between
                ' y67 - 2BV and y67 + 4BV (for the ba bar, around y64). That is a horizontal shift
                ' of 2BV over a rise of 6BV.
                If CoChai_Cot Then
                    Dim xc1 As Double = x90 - x9a1
                    Dim yc1 As Double = -y52
                    Dim xc2 As Double = xc1
                    Dim yc2 As Double = y67 - x9a1
                    Dim xc3 As Double = x90
                    Dim yc3 As Double = y67 + 2 * x9a1
                    Dim xc4 As Double = x90
                    Dim yc4 As Double = y9e - BV
                    Dim xc5 As Double = x90 + BV
                    Dim yc5 As Double = y9e
                    ' Top-storey bars get the end treatment taking so_doan, with the bar count
                    ' passed as half the perimeter count.
                    mdl_thep_thay_doi_chieu_dai.AddTH6_CoChai(X, Y, xc1, yc1, xc2, yc2, xc3, yc3, xc4, yc4, xc5, yc5, so_doan, TenCK, SLCK, b1, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                    xc1 = x91 - x9a1
                    yc1 = -y94
                    xc2 = xc1
                    yc2 = y64 - x9a1
                    xc3 = x91
                    yc3 = y64 + 2 * x9a1
                    xc4 = x91
                    yc4 = y9b - BV
                    xc5 = x91 + BV
                    yc5 = y9e
                    mdl_thep_thay_doi_chieu_dai.AddTH6_CoChai(X, Y, xc1, yc1, xc2, yc2, xc3, yc3, xc4, yc4, xc5, yc5, so_doan, TenCK, SLCK, ba, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                Else
                    ' Without the crank, each top-storey bar is a straight run from its top end
                    ' down to its start level, using the "RT" option.
                    mdl_thep_thay_doi_chieu_dai.AddTH6(X, Y, x90, y9e, x90, y52, so_doan, "RT", TenCK, SLCK, b1, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                    mdl_thep_thay_doi_chieu_dai.AddTH6(X, Y, x91, y9b, x91, y94, so_doan, "RT", TenCK, SLCK, ba, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                End If
                ' Top-storey splice dimensions: the middle points come from y9c, because y94 lies
                ' below the storey in splice types 1 and 2. The stagger dimension is skipped when
                ' the stagger length is zero.
                AddDimSXC(xDim + kc2dim(), y65, xDim + kc2dim(), y67, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                If Lnoi2 > 0 Then AddDimSXC(xDim + kc2dim(), y67, xDim + kc2dim(), y9c, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                AddDimSXC(xDim + kc2dim(), y9c, xDim + kc2dim(), y64, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                AddDimSXC(xDim + kc2dim(), y64, xDim + kc2dim(), y9, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
            Else
                If CoChai_Cot Then
                    Dim xc1 As Double = x90 - x9a1
                    Dim yc1 As Double = y52
                    Dim xc2 As Double = xc1
                    Dim yc2 As Double = y67 - x9a1
                    Dim xc3 As Double = x90
                    Dim yc3 As Double = y67 + 2 * x9a1
                    Dim xc4 As Double = x90
                    Dim yc4 As Double = y9e
                    mdl_thep_thay_doi_chieu_dai.AddTH2_CoChai(X, Y, xc1, yc1, xc2, yc2, xc3, yc3, xc4, yc4, TenCK, SLCK, b1, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                    xc1 = x91 - x9a1
                    yc1 = y94
                    xc2 = xc1
                    yc2 = y64 - x9a1
                    xc3 = x91
                    yc3 = y64 + 2 * x9a1
                    xc4 = x91
                    yc4 = y9b
                    mdl_thep_thay_doi_chieu_dai.AddTH2_CoChai(X, Y, xc1, yc1, xc2, yc2, xc3, yc3, xc4, yc4, TenCK, SLCK, ba, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                Else
                    ' Lower storeys use a plain bar with the "L" option, from the splice start up
                    ' to the lap end in the next storey.
                    mdl_thep_thay_doi_chieu_dai.AddTH2(X, Y, x90, y52, x90, y9e, "L", TenCK, SLCK, b1, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                    mdl_thep_thay_doi_chieu_dai.AddTH2(X, Y, x91, y94, x91, y9b, "L", TenCK, SLCK, ba, fa, chuvi_thep_dai / 2, "MIVELIA.MBD.TCT.MB")
                End If

                AddDimSXC(xDim + kc2dim(), y65, xDim + kc2dim(), y67, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                ' The stagger dimension, from the end of the first lap up to the start of the
                ' second bar, is drawn only when the stagger length is positive.
                If Lnoi2 > 0 Then AddDimSXC(xDim + kc2dim(), y67, xDim + kc2dim(), y94, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                AddDimSXC(xDim + kc2dim(), y94, xDim + kc2dim(), y64, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
                AddDimSXC(xDim + kc2dim(), y64, xDim + kc2dim(), y9, xDim + kc2dim() * 2, 0.0, 90.0, X, Y, 0)
            End If
            ' Overall storey height, on a third dimension line outside the splice chain.
            AddDimSXC(xDim + kc2dim(), y2, xDim + kc2dim(), y9, xDim + kc2dim() * 3, 0.0, 90.0, X, Y, 0)
        End Using
    End Sub
End Class
