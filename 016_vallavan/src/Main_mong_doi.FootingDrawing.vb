' Reads footing, column, lean-concrete and rebar values from the form's text boxes, then draws a
' rectangular footing carrying two columns, each part placed relative to one picked base point.
' The drawing has a plan with dimensions and bar labels, a section A-A placed above the plan, and
' a six-row bar schedule placed to the right of the section. A closed polyline of the footing
' outline is added beside a second copy of the plan and tagged with xdata that holds key sizes and
' the summed schedule value. The point must be picked before the document lock and the outer
' transaction are opened. The inner polyline transaction commits before the outer one.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for the drawing. The picked point lands in the form field pt, and every plan
    ''' helper call afterwards is offset by pt.X and pt.Y.
    ''' </summary>
    Public Sub VE_MONGDOI()
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt móng đôi..."})
        Dim lx_F As Double
        Dim lx_BT As Double
        Dim lx_G As Double
        Dim ly_F As Double
        Dim ly_BT As Double
        Dim ly_1 As Double
        Dim ly_2 As Double
        Dim ly_3 As Double
        Dim hm As Double
        Dim h_com As Double
        Dim h_cm As Double
        Dim h_dm As Double
        Dim b_lot As Double
        Dim ddh_thep_t As Double
        Dim ddh_thep_f As Double
        Dim sl_x As Double
        Dim sl_y As Double
        Dim dk_x As Double
        Dim dk_y As Double
        Dim a_x As Double
        Dim camxa As Double
        Dim camya As Double
        Dim DEM_DCd As Double
        Dim DEM_DDd As Double
        Dim DEM_DCf As Double
        Dim DEM_DDf As Double
        Dim DEM_DCfa As Double
        Dim DEM_DDfa As Double
        Dim DEM_DCfb As Double
        ' Checked right after the point pick and before any lock or transaction: when the flag is
        ' True the form is shown again and nothing is drawn.
        If molSYS_VAR2.SYS_GET_OUT2 = True Then Me.Show() : Exit Sub
        ' The document is locked because these database writes are made from a form rather than
        ' from a command.
        Using docLock As DocumentLock = EDs.DOC().LockDocument()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Each text box is converted to Double by implicit conversion, using the current
                ' culture. Empty or non-numeric text throws before anything is drawn. In plan x
                ' the footing runs lx_F, lx_BT (column 1), lx_G, ly_F (column 2), ly_BT. In plan y
                ' it runs ly_1, ly_2 (column depth), ly_3.
                lx_F = txt_X1.Text
                lx_BT = txt_X2.Text
                lx_G = txt_X3.Text
                ly_F = txt_X4.Text
                ly_BT = txt_X5.Text
                ly_1 = txt_Y1.Text
                ly_2 = txt_Y2.Text
                ly_3 = txt_Y3.Text
                hm = txt_Hg.Text
                h_com = txt_Hcom.Text
                h_cm = txt_Hcm.Text
                h_dm = txt_Hdm.Text
                b_lot = txt_btl.Text
                ' ddh_thep_t is later subtracted twice from every schedule bar length. ddh_thep_f
                ' is used only as the inset for the column drawings in the plan.
                ddh_thep_t = bv_thep_mong()
                ddh_thep_f = bv_thep()
                sl_x = txt_SL_Cx3.Text
                sl_y = txt_SL_Cy3.Text
                dk_x = txt_DK_Thep3.Text
                dk_y = txt_DK_Thep4.Text
                a_x = txt_a4.Text
                camxa = txt_SL_Cx5.Text
                camya = txt_SL_Cy5.Text
                DEM_DCd = txt_DK_Thep5.Text
                DEM_DDd = txt_DK_Thep6.Text
                DEM_DCf = txt_a6.Text
                DEM_DDf = txt_FaX1.Text
                DEM_DCfa = txt_a_X1.Text
                DEM_DDfa = txt_FaY2.Text
                DEM_DCfb = txt_a_Y2.Text
                ' "%%c" is the AutoCAD control code for the diameter sign. Labels 1, 2, 4 and 6
                ' read diameter, then the separator from ky_hieu_rai_thep_MD(), then spacing.
                Dim kh_thep1 As String = "%%c" & DEM_DDf & ky_hieu_rai_thep_MD() & DEM_DCfa
                Dim kh_thep2 As String = "%%c" & DEM_DDfa & ky_hieu_rai_thep_MD() & DEM_DCfb
                ' sl_x + sl_y is a numeric Double sum before the concatenation, so sl_x = 4, sl_y
                ' = 2, dk_x = 18 gives "6%%c18" and not "42".
                Dim kh_thep3 As String = (sl_x + sl_y) & "%%c" & dk_x
                Dim kh_thep4 As String = "%%c" & dk_y & ky_hieu_rai_thep_MD() & a_x
                Dim kh_thep5 As String = (camxa + camya) & "%%c" & DEM_DCd
                Dim kh_thep6 As String = "%%c" & DEM_DDd & ky_hieu_rai_thep_MD() & DEM_DCf
                ' Outer footing corners pk1..pk4 run counter-clockwise from (0,0). With total
                ' length L = lx_F+lx_BT+lx_G+ly_F+ly_BT and width W = ly_1+ly_2+ly_3, they are
                ' (0,0), (L,0), (L,W), (0,W).
                Dim pk1t As Double = 0
                Dim pk1f As Double = 0
                Dim pk2t As Double = lx_F + lx_BT + lx_G + ly_F + ly_BT
                Dim pk2f As Double = 0
                Dim pk3t As Double = lx_F + lx_BT + lx_G + ly_F + ly_BT
                Dim pk3f As Double = ly_1 + ly_2 + ly_3
                Dim pk4t As Double = 0
                Dim pk4f As Double = ly_1 + ly_2 + ly_3
                ' Column 1 corners pk1d..pk4d span x lx_F..lx_F+lx_BT. Column 2 corners pk5d..pk8d
                ' span x lx_F+lx_BT+lx_G..+ly_F. Both span y ly_1..ly_1+ly_2.
                Dim pk1dx As Double = lx_F
                Dim pk1dy As Double = ly_1
                Dim pk2dx As Double = lx_F + lx_BT
                Dim pk2dy As Double = ly_1
                Dim pk3dx As Double = lx_F + lx_BT
                Dim pk3dy As Double = ly_1 + ly_2
                Dim pk4dx As Double = lx_F
                Dim pk4dy As Double = ly_1 + ly_2
                Dim pk5dx As Double = lx_F + lx_BT + lx_G
                Dim pk5dy As Double = ly_1
                Dim pk6dx As Double = lx_F + lx_BT + lx_G + ly_F
                Dim pk6dy As Double = ly_1
                Dim pk7dx As Double = lx_F + lx_BT + lx_G + ly_F
                Dim pk7dy As Double = ly_1 + ly_2
                Dim pk8dx As Double = lx_F + lx_BT + lx_G
                Dim pk8dy As Double = ly_1 + ly_2
                ' Lean-concrete outline: the footing rectangle grown by b_lot on every side.
                Dim pk1da As Double = -b_lot
                Dim pk1db As Double = -b_lot
                Dim pk2da As Double = lx_F + lx_BT + lx_G + ly_F + ly_BT + b_lot
                Dim pk2db As Double = -b_lot
                Dim pk3da As Double = lx_F + lx_BT + lx_G + ly_F + ly_BT + b_lot
                Dim pk3db As Double = ly_1 + ly_2 + ly_3 + b_lot
                Dim pk4da As Double = -b_lot
                Dim pk4db As Double = ly_1 + ly_2 + ly_3 + b_lot
                Dim DEM_DCd_bt As Double
                Dim DEM_DDd_bt As Double
                Dim DEM_DCf_bt As Double
                Dim DEM_DDf_bt As Double
                ' The four offsets start at 0. All four become 50 only when lx_F, ly_BT, ly_1 and
                ' ly_3 are all non-zero. Any zero leaves all four at 0, so the inner rectangle
                ' then hugs the two columns exactly.
                If lx_F = 0 Then
                    DEM_DCd_bt = 0
                Else
                    If ly_BT = 0 Then
                        DEM_DDd_bt = 0
                    Else
                        If ly_1 = 0 Then
                            DEM_DCf_bt = 0
                        Else
                            If ly_3 = 0 Then
                                DEM_DDf_bt = 0
                            Else
                                DEM_DCd_bt = 50
                                DEM_DDd_bt = 50
                                DEM_DCf_bt = 50
                                DEM_DDf_bt = 50
                            End If
                        End If
                    End If
                End If
                ' Inner rectangle around both columns, widened by the offsets. It is the inner
                ' edge of the sloped top seen in plan.
                Dim pk1ax As Double = lx_F - DEM_DCd_bt
                Dim pk1ay As Double = ly_1 - DEM_DCf_bt
                Dim pk3ax As Double = lx_F + lx_BT + lx_G + ly_F + DEM_DDd_bt
                Dim pk3ay As Double = ly_1 - DEM_DCf_bt
                Dim pk5ax As Double = lx_F + lx_BT + lx_G + ly_F + DEM_DDd_bt
                Dim pk5ay As Double = ly_1 + ly_2 + DEM_DDf_bt
                Dim pk2ax As Double = lx_F - DEM_DCd_bt
                Dim pk2ay As Double = ly_1 + ly_2 + DEM_DDf_bt
                ' Draw order: footing, lean concrete, inner rectangle, then the two columns. The
                ' four lines after them join each outer corner to the matching inner corner.
                hinh_vuong(pk1t, pk1f, pk3t, pk3f, LA_BT(), 0, pt.X, pt.Y)
                hinh_vuong(pk1da, pk1db, pk3da, pk3db, LA_KHAC(), 0, pt.X, pt.Y)
                hinh_vuong(pk1ax, pk1ay, pk5ax, pk5ay, LA_KHAC(), 0, pt.X, pt.Y)
                hinh_vuong(pk1dx, pk1dy, pk3dx, pk3dy, LA_BT(), 0, pt.X, pt.Y)
                hinh_vuong(pk5dx, pk5dy, pk7dx, pk7dy, LA_BT(), 0, pt.X, pt.Y)
                Addline1(pk1t, pk1f, pk1ax, pk1ay, LA_KHAC(), pt.X, pt.Y)
                Addline1(pk4t, pk4f, pk2ax, pk2ay, LA_KHAC(), pt.X, pt.Y)
                Addline1(pk2t, pk2f, pk3ax, pk3ay, LA_KHAC(), pt.X, pt.Y)
                Addline1(pk3t, pk3f, pk5ax, pk5ay, LA_KHAC(), pt.X, pt.Y)
                ' pk2dax = L and pk2day = W are reused below for the block choice, bar counts, the
                ' schedule and the placement of the table and the plan copy.
                Dim pk2dax As Double = lx_F + lx_BT + lx_G + ly_F + ly_BT
                Dim pk2day As Double = ly_1 + ly_2 + ly_3
                ' The block is chosen by footing width in 200 steps: W = 1500 picks "X1600". Any
                ' width above 2200 falls back to "X1000". It is inserted at the plan's top-right
                ' corner (L, W).
                If pk2day <= 1000 Then
                    Insert_Block1(pk2dax, pk2day, "X1000", pt.X, pt.Y)
                ElseIf pk2day <= 1200 Then
                    Insert_Block1(pk2dax, pk2day, "X1200", pt.X, pt.Y)
                ElseIf pk2day <= 1400 Then
                    Insert_Block1(pk2dax, pk2day, "X1400", pt.X, pt.Y)
                ElseIf pk2day <= 1600 Then
                    Insert_Block1(pk2dax, pk2day, "X1600", pt.X, pt.Y)
                ElseIf pk2day <= 1800 Then
                    Insert_Block1(pk2dax, pk2day, "X1800", pt.X, pt.Y)
                ElseIf pk2day <= 2000 Then
                    Insert_Block1(pk2dax, pk2day, "X2000", pt.X, pt.Y)
                ElseIf pk2day <= 2200 Then
                    Insert_Block1(pk2dax, pk2day, "X2200", pt.X, pt.Y)
                Else
                    Insert_Block1(pk2dax, pk2day, "X1000", pt.X, pt.Y)
                End If
                ' Labels 1 and 2 and their marks sit at fixed offsets from the block's insertion
                ' point, so they move with the top-right corner.
                AddTextSXC(pk2dax - 509, pk2day + 227, kh_thep1, caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddTextSXC(pk2dax + 120, pk2day - 237, kh_thep2, caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddTextSXC(pk2dax - 606, pk2day + 169, "1", caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddTextSXC(pk2dax + 525, pk2day - 286, "2", caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                VeDaiHCN(pk1dx, pk1dy, pk3dx, pk3dy, LA_TD(), 2, ddh_thep_f, pt.X, pt.Y)
                VeDaiHCN(pk5dx, pk5dy, pk7dx, pk7dy, LA_TD(), 2, ddh_thep_f, pt.X, pt.Y)
                Hacth_Array2(pk1dx + ddh_thep_f + 25, pk1dy + ddh_thep_f + 25, 15, LA_TC(), LA_TC(), 2, sl_y / 2 + 2, lx_BT - 2 * (ddh_thep_f + 25), ly_2 - 2 * (ddh_thep_f + 25), pt.X, pt.Y)
                Hacth_Array2(pk1dx + ddh_thep_f + 25, pk1dy + ddh_thep_f + 25, 15, LA_TC(), LA_TC(), sl_x / 2, 2, lx_BT - 2 * (ddh_thep_f + 25), ly_2 - 2 * (ddh_thep_f + 25), pt.X, pt.Y)
                Hacth_Array2(pk5dx + ddh_thep_f + 25, pk5dy + ddh_thep_f + 25, 15, LA_TC(), LA_TC(), 2, camya / 2 + 2, ly_F - 2 * (ddh_thep_f + 25), ly_2 - 2 * (ddh_thep_f + 25), pt.X, pt.Y)
                Hacth_Array2(pk5dx + ddh_thep_f + 25, pk5dy + ddh_thep_f + 25, 15, LA_TC(), LA_TC(), camxa / 2, 2, ly_F - 2 * (ddh_thep_f + 25), ly_2 - 2 * (ddh_thep_f + 25), pt.X, pt.Y)
                ' Horizontal chain sits 100 below the lean-concrete edge, with breaks at -b_lot,
                ' 0, lx_F, lx_F+lx_BT, column 2's two faces, L and L+b_lot. The overall 0..L
                ' dimension sits a further 200 out.
                AddDimSXC(pk1da, pk1db - 100, pk1t, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk1t, pk1db - 100, pk1dx, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk1dx, pk1db - 100, pk2dx, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk2dx, pk1db - 100, pk5dx, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk5dx, pk1db - 100, pk6dx, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk6dx, pk1db - 100, pk2t, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk2t, pk1db - 100, pk2da, pk1db - 100, 0, pk1db - 100 - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(pk1t, pk1db - 100, pk2t, pk1db - 100, 0, pk1db - 100 - kc2dim() - 200, 0, pt.X, pt.Y, 0)
                ' Vertical chain 100 left of the lean concrete, rotated 90, broken at -b_lot, 0,
                ' ly_1, ly_1+ly_2, W and W+b_lot, plus an overall 0..W dimension 200 further out.
                AddDimSXC(pk1da - 100, pk1db, pk1da - 100, pk1f, pk1da - 100 - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(pk1da - 100, pk1f, pk1da - 100, pk1dy, pk1da - 100 - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(pk1da - 100, pk1dy, pk1da - 100, pk4dy, pk1da - 100 - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(pk1da - 100, pk4dy, pk1da - 100, pk4f, pk1da - 100 - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(pk1da - 100, pk4f, pk1da - 100, pk4db, pk1da - 100 - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(pk1da - 100, pk1f, pk1da - 100, pk4f, pk1da - 100 - kc2dim() - 200, 0, 90, pt.X, pt.Y, 0)
                ' Two diagonals cross each column's inset rectangle. Marks 3 and 4 are labelled at
                ' the column centre and near its bottom edge.
                Addline1(pk1dx + ddh_thep_f + 25, pk1dy + ddh_thep_f + 25, pk3dx - ddh_thep_f - 25, pk3dy - ddh_thep_f - 25, LA_KHAC(), pt.X, pt.Y)
                Addline1(pk4dx + ddh_thep_f + 25, pk4dy - ddh_thep_f - 25, pk2dx - ddh_thep_f - 25, pk2dy + ddh_thep_f + 25, LA_KHAC(), pt.X, pt.Y)
                KHT_tren_trai_1(pk1dx + lx_BT / 2, pk1dy + ly_2 / 2, 0, LA_DIM(), caochu_MD(), kh_thep3, "3", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)
                ' This helper takes integers, so the coordinates and the text height are rounded
                ' by CInt, which sends an exact .5 to the even neighbour.
                KHT_duoi_trai_1(CInt(pk1dx + lx_BT / 2), CInt(pk1dy + ddh_thep_f), 0, LA_DIM(), CInt(caochu_MD()), kh_thep4, "4", caochu_MD(), 0.7, LA_TEXT(), CInt(pt.X), CInt(pt.Y))
                Addline1(pk5dx + ddh_thep_f + 25, pk5dy + ddh_thep_f + 25, pk7dx - ddh_thep_f - 25, pk7dy - ddh_thep_f - 25, LA_KHAC(), pt.X, pt.Y)
                Addline1(pk8dx + ddh_thep_f + 25, pk8dy - ddh_thep_f - 25, pk6dx - ddh_thep_f - 25, pk6dy + ddh_thep_f + 25, LA_KHAC(), pt.X, pt.Y)
                KHT_tren_trai_1(pk5dx + ly_F / 2, pk5dy + ly_2 / 2, 0, LA_DIM(), caochu_MD(), kh_thep5, "5", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)
                KHT_duoi_trai_1(CInt(pk5dx + ly_F / 2), CInt(pk5dy + ddh_thep_f), 0, LA_DIM(), CInt(caochu_MD()), kh_thep6, "6", caochu_MD(), 0.7, LA_TEXT(), CInt(pt.X), CInt(pt.Y))
                ' Section-cut arrows marked "A" sit outside the lean concrete on both sides, 50
                ' above the column tops (pk4dy).
                AddPL2(pk1da - 200, pk4dy + 50, pk1da - 50, pk4dy + 50, LA_KHAC(), 2, pt.X, pt.Y)
                AddTextSXC(pk1da - 160, pk4dy + 50 + 20, "A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddPL2(pk2da + 200, pk4dy + 50, pk2da + 50, pk4dy + 50, LA_KHAC(), 2, pt.X, pt.Y)
                AddTextSXC(pk2da + 90, pk4dy + 50 + 20, "A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                ' The title position is a fixed offset from pt and does not scale with footing
                ' size.
                AddTextSXC(880, -900, "%%UMẶT BẰNG MÓNG ĐÔI", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                ' Section coordinates use Decimal. x runs as in the plan. y stacks h_dm, h_cm,
                ' h_com and hm upward from the footing base, and the section's top level is
                ' h_dm+h_cm+h_com+hm.
                Dim pk1tx As Decimal = 0
                Dim pk1ty As Decimal = 0
                Dim pk2tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + ly_BT)
                Dim pk2ty As Decimal = 0
                Dim pk3tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + ly_BT)
                Dim pk3ty As Decimal = CDec(h_dm)
                Dim pk4tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + DEM_DDd_bt)
                Dim pk4ty As Decimal = CDec(h_dm + h_cm)
                Dim pk5tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F)
                Dim pk5ty As Decimal = CDec(h_dm + h_cm)
                Dim pk6tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F)
                Dim pk6ty As Decimal = CDec(h_dm + h_cm + h_com)
                Dim pk7tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + ly_BT)
                Dim pk7ty As Decimal = CDec(h_dm + h_cm + h_com)
                Dim pk8tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + ly_BT)
                Dim pk8ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk9tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F)
                Dim pk9ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk10tx As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F)
                Dim pk10ty As Decimal = CDec(h_dm + h_cm + h_com + hm + 100)
                Dim pk11tx As Decimal = CDec(lx_F + lx_BT + lx_G)
                Dim pk11ty As Decimal = CDec(h_dm + h_cm + h_com + hm + 100)
                Dim pk12tx As Decimal = CDec(lx_F + lx_BT + lx_G)
                Dim pk12ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk13tx As Decimal = CDec(lx_F + lx_BT)
                Dim pk13ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk14tx As Decimal = CDec(lx_F + lx_BT)
                Dim pk14ty As Decimal = CDec(h_dm + h_cm + h_com + hm + 100)
                Dim pk15tx As Decimal = CDec(lx_F)
                Dim pk15ty As Decimal = CDec(h_dm + h_cm + h_com + hm + 100)
                Dim pk16tx As Decimal = CDec(lx_F)
                Dim pk16ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk17tx As Decimal = 0
                Dim pk17ty As Decimal = CDec(h_dm + h_cm + h_com + hm)
                Dim pk18tx As Decimal = 0
                Dim pk18ty As Decimal = CDec(h_dm + h_cm + h_com)
                Dim pk19tx As Decimal = CDec(lx_F)
                Dim pk19ty As Decimal = CDec(h_dm + h_cm + h_com)
                Dim pk20tx As Decimal = CDec(lx_F)
                Dim pk20ty As Decimal = CDec(h_dm + h_cm)
                Dim pk21tx As Decimal = CDec(lx_F - DEM_DCd_bt)
                Dim pk21ty As Decimal = CDec(h_dm + h_cm)
                Dim pk22tx As Decimal = 0
                Dim pk22ty As Decimal = CDec(h_dm)
                Dim pk23tx As Decimal = CDec(lx_F + lx_BT)
                Dim pk23ty As Decimal = CDec(h_dm + h_cm)
                Dim pk24tx As Decimal = CDec(lx_F + lx_BT + lx_G)
                Dim pk24ty As Decimal = CDec(h_dm + h_cm)
                Dim pk25tx As Decimal = CDec(lx_F + lx_BT + lx_G)
                Dim pk25ty As Decimal = CDec(h_dm + h_cm + h_com)
                Dim pk26tx As Decimal = CDec(lx_F + lx_BT)
                Dim pk26ty As Decimal = CDec(h_dm + h_cm + h_com)
                ' Lean concrete in section: a strip b_lot thick under the base, running from
                ' -b_lot to L+b_lot.
                Dim p1 As Decimal = CDec(-b_lot)
                Dim p1k As Decimal = 0
                Dim p2 As Decimal = CDec(-b_lot)
                Dim p2k As Decimal = CDec(-b_lot)
                Dim p3 As Decimal = CDec(lx_F + lx_BT + lx_G + ly_F + ly_BT + b_lot)
                Dim p3k As Decimal = CDec(-b_lot)
                ' The section origin sits above the plan by the footing width plus 1500, so the
                ' two views never overlap whatever W is.
                Dim ptpx As Decimal = CDec(pt.X)
                Dim ptpy As Decimal = CDec(pt.Y + ly_1 + ly_2 + ly_3 + 1500)
                ' "AR-CONC" is a standard AutoCAD hatch pattern. The rectangle drawn next outlines
                ' the same hatched strip.
                HacthHCN(p1, p1k, p3, p3k, LA_KHAC(), LA_KHAC(), "AR-CONC", False, hatch_bt_MD(), ptpx, ptpy)
                hinh_vuong(p1, p1k, p3, p3k, LA_KHAC(), 0, ptpx, ptpy)
                ' The outline goes up the left edge to h_dm and slopes inward to (lx_F - offset,
                ' h_dm+h_cm). It then steps up past each column with 100 stubs above the top
                ' level, and comes down the right side by the mirrored slope. Gaps left at
                ' pk18-pk17, pk15-pk14, pk11-pk10 and pk7-pk8 are filled by the NetCatX/NetCatY
                ' calls below.
                Addline1(pk1tx, pk1ty, pk22tx, pk22ty, LA_BT(), ptpx, ptpy)
                Addline1(pk22tx, pk22ty, pk21tx, pk21ty, LA_BT(), ptpx, ptpy)
                Addline1(pk21tx, pk21ty, pk20tx, pk20ty, LA_BT(), ptpx, ptpy)
                Addline1(pk20tx, pk20ty, pk19tx, pk19ty, LA_BT(), ptpx, ptpy)
                Addline1(pk19tx, pk19ty, pk18tx, pk18ty, LA_BT(), ptpx, ptpy)
                Addline1(pk17tx, pk17ty, pk16tx, pk16ty, LA_BT(), ptpx, ptpy)
                Addline1(pk16tx, pk16ty, pk15tx, pk15ty, LA_BT(), ptpx, ptpy)
                Addline1(pk14tx, pk14ty, pk13tx, pk13ty, LA_BT(), ptpx, ptpy)
                Addline1(pk13tx, pk13ty, pk12tx, pk12ty, LA_BT(), ptpx, ptpy)
                Addline1(pk12tx, pk12ty, pk11tx, pk11ty, LA_BT(), ptpx, ptpy)
                Addline1(pk10tx, pk10ty, pk9tx, pk9ty, LA_BT(), ptpx, ptpy)
                Addline1(pk9tx, pk9ty, pk8tx, pk8ty, LA_BT(), ptpx, ptpy)
                Addline1(pk7tx, pk7ty, pk6tx, pk6ty, LA_BT(), ptpx, ptpy)
                Addline1(pk6tx, pk6ty, pk5tx, pk5ty, LA_BT(), ptpx, ptpy)
                Addline1(pk5tx, pk5ty, pk4tx, pk4ty, LA_BT(), ptpx, ptpy)
                Addline1(pk4tx, pk4ty, pk3tx, pk3ty, LA_BT(), ptpx, ptpy)
                Addline1(pk3tx, pk3ty, pk2tx, pk2ty, LA_BT(), ptpx, ptpy)
                Addline1(pk1tx, pk1ty, pk2tx, pk2ty, LA_BT(), ptpx, ptpy)
                ' lx_max is the larger of the left and right overhangs and decides how the block
                ' between the columns is drawn.
                Dim lx_max As Decimal
                If lx_F > ly_BT Then
                    lx_max = CDec(lx_F)
                Else
                    lx_max = CDec(ly_BT)
                End If
                ' A gap narrower than 2*lx_max gives a plain rectangle. An equal gap gives a V
                ' down to h_dm at mid-gap. A wider gap with both overhangs non-zero gives a
                ' flat-bottomed notch whose sides copy the outer slopes. Example: lx_F = ly_BT =
                ' 600, lx_G = 1500 > 1200 puts mk_x at lx_F+lx_BT+600 and mo_x at lx_F+lx_BT+900,
                ' leaving a 300 flat.
                If lx_G < 2 * lx_max Then
                    hinh_vuong(pk26tx, pk26ty, pk24tx, pk24ty, LA_BT(), 0, ptpx, ptpy)
                ElseIf lx_G = 2 * lx_max Then
                    ' mg_x is the gap's midpoint. The V's sides start 50 inside each column face
                    ' at h_dm+h_cm.
                    Dim mg_x As Decimal = CDec(pk26tx + lx_G / 2)
                    Dim mg_y As Decimal = pk22ty
                    Addline1(pk23tx, pk23ty, pk26tx, pk26ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk26tx, pk26ty, pk25tx, pk25ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk25tx, pk25ty, pk24tx, pk24ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk24tx, pk24ty, pk24tx - 50, pk24ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk24tx - 50, pk24ty, mg_x, mg_y, LA_BT(), ptpx, ptpy)
                    Addline1(mg_x, mg_y, pk23tx + 50, pk23ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk23tx + 50, pk23ty, pk23tx, pk23ty, LA_BT(), ptpx, ptpy)
                ElseIf lx_F = 0 Then
                    hinh_vuong(pk26tx, pk26ty, pk24tx, pk24ty, LA_BT(), 0, ptpx, ptpy)
                ElseIf ly_BT = 0 Then
                    hinh_vuong(pk26tx, pk26ty, pk24tx, pk24ty, LA_BT(), 0, ptpx, ptpy)
                Else
                    ' mk_x lies lx_F past column 1's right face and mo_x lies ly_BT before column
                    ' 2's left face. Each inner slope therefore has the same run and drop as the
                    ' outer slope on its side.
                    Dim mk_x As Decimal = CDec(lx_F + lx_BT + lx_F)
                    Dim mk_y As Decimal = pk22ty
                    Dim mo_x As Decimal = CDec(lx_F + lx_BT + lx_G - ly_BT)
                    Dim mo_y As Decimal = pk22ty
                    Addline1(pk23tx, pk23ty, pk26tx, pk26ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk26tx, pk26ty, pk25tx, pk25ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk25tx, pk25ty, pk24tx, pk24ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk24tx, pk24ty, pk24tx - 50, pk24ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk24tx - 50, pk24ty, mo_x, mo_y, LA_BT(), ptpx, ptpy)
                    Addline1(mo_x, mo_y, mk_x, mk_y, LA_BT(), ptpx, ptpy)
                    Addline1(mk_x, mk_y, pk23tx + 50, pk23ty, LA_BT(), ptpx, ptpy)
                    Addline1(pk23tx + 50, pk23ty, pk23tx, pk23ty, LA_BT(), ptpx, ptpy)
                End If
                NetCatX(pk15tx, pk15ty, pk14tx, pk14ty, LA_KHAC(), 30, ptpx, ptpy)
                NetCatX(pk11tx, pk11ty, pk10tx, pk10ty, LA_KHAC(), 30, ptpx, ptpy)
                NetCatY(pk18tx, pk18ty, pk17tx, pk17ty, LA_KHAC(), 30, ptpx, ptpy)
                NetCatY(pk7tx, pk7ty, pk8tx, pk8ty, LA_KHAC(), 30, ptpx, ptpy)
                ' When unchecked, the bar-2 line is raised by 30 and label 1 sits at +60. When
                ' checked, the line stays on the base offset and label 1 sits at +30. The bar
                ' count is the same either way and matches the schedule: total length / mark 2
                ' spacing + 1, rounded.
                If Not thep_duoi_x.Checked Then
                    AddPL4(pk1tx + 70, pk1ty + 60, pk1tx + 30, pk1ty + 30, pk2tx - 30, pk2ty + 30, pk2tx - 70, pk2ty + 60, LA_TC(), 0, False, ptpx, ptpy + 30)
                    ' Math.Round with no mode sends an exact half to the even neighbour, so 14.5
                    ' gives 14 bars and 15.5 gives 16.
                    Dim sl_thanh1 As Decimal = CDec(Round(pk2dax / DEM_DCfb + 1, 0))
                    ' Bar points start 80 in from x = 0 and are spread over L - 160, leaving 80 at
                    ' each end.
                    Hacth_Array2(pk1tx + 80, pk1ty + 45, 15, LA_TC(), LA_TC(), sl_thanh1, 0, lx_F + lx_BT + lx_G + ly_F + ly_BT - 160, 0, ptpx, ptpy)
                    KHT_duoi_phai_1(pk1tx + 80, pk1ty + 45, 0, LA_DIM(), caochu_MD(), kh_thep2, "2", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                    KHT_tren_trai_1(pk2tx - 180, pk2ty + 60, 0, LA_DIM(), caochu_MD(), kh_thep1, "1", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                Else
                    AddPL4(pk1tx + 70, pk1ty + 60, pk1tx + 30, pk1ty + 30, pk2tx - 30, pk2ty + 30, pk2tx - 70, pk2ty + 60, LA_TC(), 0, False, ptpx, ptpy)
                    Dim sl_thanh2 As Decimal = CDec(Round(pk2dax / DEM_DCfb + 1, 0))
                    Hacth_Array2(pk1tx + 80, pk1ty + 45, 15, LA_TC(), LA_TC(), sl_thanh2, 0, lx_F + lx_BT + lx_G + ly_F + ly_BT - 160, 0, ptpx, ptpy)
                    KHT_duoi_phai_1(pk1tx + 80, pk1ty + 45, 0, LA_DIM(), caochu_MD(), kh_thep2, "2", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                    KHT_tren_trai_1(pk2tx - 180, pk2ty + 30, 0, LA_DIM(), caochu_MD(), kh_thep1, "1", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                End If
                ' Two lines on LA_TC run full length, 30 below the top level and 30 above the top
                ' of the h_com layer.
                Addline1(pk17tx, pk17ty - 30, pk8tx, pk8ty - 30, LA_TC(), ptpx, ptpy)
                Addline1(pk18tx, pk18ty + 30, pk7tx, pk7ty + 30, LA_TC(), ptpx, ptpy)
                ' Section horizontal chain sits 100 below the lean concrete, with breaks at
                ' -b_lot, 0, lx_F, both faces of each column, L and L+b_lot, plus an overall
                ' dimension 200 out.
                AddDimSXC(p2, p2k - 100, pk1tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk1tx, p2k - 100, pk20tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk20tx, p2k - 100, pk23tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk23tx, p2k - 100, pk24tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk24tx, p2k - 100, pk5tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk5tx, p2k - 100, pk3tx, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(pk3tx, p2k - 100, p3, p2k - 100, 0, p2k - 100 - kc2dim(), 0, ptpx, ptpy, 0)
                AddDimSXC(p2, p2k - 100, p3, p2k - 100, 0, p2k - 100 - kc2dim() - 200, 0, ptpx, ptpy, 0)
                ' Vertical chain 100 left of the lean concrete, with breaks at -b_lot, 0, h_dm,
                ' h_dm+h_cm, +h_com and the top level, plus an overall from -b_lot to the top.
                AddDimSXC(p2 - 100, p2k, p1 - 100, p1k, p1 - 100 - kc2dim(), 0, 90, ptpx, ptpy, 0)
                AddDimSXC(p2 - 100, p1k, p1 - 100, pk22ty, p1 - 100 - kc2dim(), 0, 90, ptpx, ptpy, 0)
                AddDimSXC(p2 - 100, pk22ty, p1 - 100, pk21ty, p1 - 100 - kc2dim(), 0, 90, ptpx, ptpy, 0)
                AddDimSXC(p2 - 100, pk21ty, p1 - 100, pk18ty, p1 - 100 - kc2dim(), 0, 90, ptpx, ptpy, 0)
                AddDimSXC(p2 - 100, pk18ty, p1 - 100, pk17ty, p1 - 100 - kc2dim(), 0, 90, ptpx, ptpy, 0)
                AddDimSXC(p2 - 100, p2k, p1 - 100, pk17ty, p1 - 100 - kc2dim() - 200, 0, 90, ptpx, ptpy, 0)
                ' The column 1 left-face bar runs from a bottom hook (ta1..ta3 near y 60-90) up 50
                ' inside the face (ta4) to Neo_thep_MD() times dk_x above the top level (ta5),
                ' then a short end (ta6). If Neo_thep_MD() * dk_x is 600, ta5 sits 600 above
                ' pk16ty. The y2 values double that length for the intermediate bars.
                Dim ta1x As Decimal = pk20tx - 210
                Dim ta1y As Decimal = pk1ty + 90
                Dim ta2x As Decimal = pk20tx - 250
                Dim ta2y As Decimal = pk1ty + 60
                Dim ta3x As Decimal = pk20tx
                Dim ta3y As Decimal = pk1ty + 60
                Dim ta4x As Decimal = pk20tx + 50
                Dim ta4y As Decimal = pk1ty + 110
                Dim ta5x As Decimal = pk20tx + 50
                Dim ta5y As Decimal = pk16ty + Neo_thep_MD() * dk_x
                Dim ta5y2 As Decimal = pk16ty + 2 * Neo_thep_MD() * dk_x
                Dim ta6x As Decimal = pk20tx + 50 + 45
                Dim ta6y As Decimal = pk16ty + Neo_thep_MD() * dk_x - 50
                Dim ta6y2 As Decimal = pk16ty + 2 * Neo_thep_MD() * dk_x - 50
                ' tb mirrors ta at column 1's right face, with x offsets negated.
                Dim tb1x As Decimal = pk23tx + 210
                Dim tb1y As Decimal = pk1ty + 90
                Dim tb2x As Decimal = pk23tx + 250
                Dim tb2y As Decimal = pk1ty + 60
                Dim tb3x As Decimal = pk23tx
                Dim tb3y As Decimal = pk1ty + 60
                Dim tb4x As Decimal = pk23tx - 50
                Dim tb4y As Decimal = pk1ty + 110
                Dim tb5x As Decimal = pk23tx - 50
                Dim tb5y As Decimal = pk16ty + Neo_thep_MD() * dk_x
                Dim tb6x As Decimal = pk23tx - 50 - 45
                Dim tb6y As Decimal = pk16ty + Neo_thep_MD() * dk_x - 50
                ' With no left overhang the left bar becomes a copy of the right-face bar moved by
                ' -lx_BT+100, so its hook points inward. With lx_F = 0, tb4x - lx_BT + 100 = 50,
                ' the same x as ta4x.
                If lx_F = 0 Then
                    Ve_Thep_Doc_Co_Cot1(CInt(tb1x - lx_BT + 100), CInt(tb1y), CInt(tb2x - lx_BT + 100), CInt(tb2y), CInt(tb3x - lx_BT + 100), CInt(tb3y), CInt(tb4x - lx_BT + 100), CInt(tb4y), CInt(tb5x - lx_BT + 100), CInt(tb5y), CInt(tb6x - lx_BT + 100), CInt(tb6y), LA_TC(), 0, -0.41421123542850447, CInt(ptpx), CInt(ptpy))
                Else
                    ' The bulge argument has its sign flipped between left-face and right-face
                    ' bars, which mirrors the hook.
                    Ve_Thep_Doc_Co_Cot1(CInt(ta1x), CInt(ta1y), CInt(ta2x), CInt(ta2y), CInt(ta3x), CInt(ta3y), CInt(ta4x), CInt(ta4y), CInt(ta5x), CInt(ta5y), CInt(ta6x), CInt(ta6y), LA_TC(), 0, 0.41421123542850447, CInt(ptpx), CInt(ptpy))
                End If
                Ve_Thep_Doc_Co_Cot1(CInt(tb1x), CInt(tb1y), CInt(tb2x), CInt(tb2y), CInt(tb3x), CInt(tb3y), CInt(tb4x), CInt(tb4y), CInt(tb5x), CInt(tb5y), CInt(tb6x), CInt(tb6y), LA_TC(), 0, -0.41421123542850447, CInt(ptpx), CInt(ptpy))
                ' Intermediate bars: there are (sl_x+sl_y)/2 - 1 of them, spaced over lx_BT - 100,
                ' the distance between the two face bars. Example: lx_BT = 400 and 8 bars give 3
                ' bars at 100. A total of 2 makes the divisor zero, and CInt of the infinite
                ' quotient throws OverflowException.
                Dim kc_thep1 As Integer = CInt((lx_BT - 100) / ((sl_x + sl_y) / 2 - 1))
                If lx_F = 0 Then
                    ' When lx_F = 0 the array starts from the right-face bar and steps by a
                    ' negative spacing toward the left.
                    Ve_Thep_Doc_Co_Cot_AR11(CInt(tb1x), CInt(ta1y), CInt(tb2x), CInt(ta2y), CInt(tb3x), CInt(ta3y), CInt(tb4x), CInt(ta4y), CInt(tb5x), CInt(ta5y2), CInt(tb6x), CInt(ta6y2), LA_TC(), 0, -0.41421123542850447, CInt((sl_x + sl_y) / 2 - 1), -kc_thep1, CInt(ptpx), CInt(ptpy))
                Else
                    Ve_Thep_Doc_Co_Cot_AR11(CInt(ta1x), CInt(ta1y), CInt(ta2x), CInt(ta2y), CInt(ta3x), CInt(ta3y), CInt(ta4x), CInt(ta4y), CInt(ta5x), CInt(ta5y2), CInt(ta6x), CInt(ta6y2), LA_TC(), 0, 0.41421123542850447, CInt((sl_x + sl_y) / 2 - 1), kc_thep1, CInt(ptpx), CInt(ptpy))
                End If
                ' tc and td repeat the ta/tb bar shapes at column 2's left face (pk24tx) and right
                ' face (pk5tx). Their anchorage uses DEM_DCd as the diameter.
                Dim tc1x As Decimal = pk24tx - 210
                Dim tc1y As Decimal = pk1ty + 90
                Dim tc2x As Decimal = pk24tx - 250
                Dim tc2y As Decimal = pk1ty + 60
                Dim tc3x As Decimal = pk24tx
                Dim tc3y As Decimal = pk1ty + 60
                Dim tc4x As Decimal = pk24tx + 50
                Dim tc4y As Decimal = pk1ty + 110
                Dim tc5x As Decimal = pk24tx + 50
                Dim tc5y As Decimal = pk16ty + Neo_thep_MD() * DEM_DCd
                Dim tc5y2 As Decimal = pk16ty + 2 * Neo_thep_MD() * DEM_DCd
                Dim tc6x As Decimal = pk24tx + 50 + 45
                Dim tc6y As Decimal = pk16ty + Neo_thep_MD() * DEM_DCd - 50
                Dim tc6y2 As Decimal = pk16ty + 2 * Neo_thep_MD() * DEM_DCd - 50
                Dim td1x As Decimal = pk5tx + 210
                Dim td1y As Decimal = pk1ty + 90
                Dim td2x As Decimal = pk5tx + 250
                Dim td2y As Decimal = pk1ty + 60
                Dim td3x As Decimal = pk5tx
                Dim td3y As Decimal = pk1ty + 60
                Dim td4x As Decimal = pk5tx - 50
                Dim td4y As Decimal = pk1ty + 110
                Dim td5x As Decimal = pk5tx - 50
                Dim td5y As Decimal = pk16ty + Neo_thep_MD() * DEM_DCd
                Dim td6x As Decimal = pk5tx - 50 - 45
                Dim td6y As Decimal = pk16ty + Neo_thep_MD() * DEM_DCd - 50
                Ve_Thep_Doc_Co_Cot1(CInt(tc1x), CInt(tc1y), CInt(tc2x), CInt(tc2y), CInt(tc3x), CInt(tc3y), CInt(tc4x), CInt(tc4y), CInt(tc5x), CInt(tc5y), CInt(tc6x), CInt(tc6y), LA_TC(), 0, 0.41421123542850447, CInt(ptpx), CInt(ptpy))
                ' With no right overhang the right bar becomes a copy of the left-face bar moved
                ' by ly_F - 100, keeping the positive bulge so the hook points inward.
                If ly_BT = 0 Then
                    Ve_Thep_Doc_Co_Cot1(CInt(tc1x + ly_F - 100), CInt(tc1y), CInt(tc2x + ly_F - 100), CInt(tc2y), CInt(tc3x + ly_F - 100), CInt(tc3y), CInt(tc4x + ly_F - 100), CInt(tc4y), CInt(tc5x + ly_F - 100), CInt(tc5y), CInt(tc6x + ly_F - 100), CInt(tc6y), LA_TC(), 0, 0.41421123542850447, CInt(ptpx), CInt(ptpy))
                Else
                    Ve_Thep_Doc_Co_Cot1(CInt(td1x), CInt(td1y), CInt(td2x), CInt(td2y), CInt(td3x), CInt(td3y), CInt(td4x), CInt(td4y), CInt(td5x), CInt(td5y), CInt(td6x), CInt(td6y), LA_TC(), 0, -0.41421123542850447, CInt(ptpx), CInt(ptpy))
                End If
                ' Same spacing rule as kc_thep1, using camxa+camya over ly_F - 100. The array
                ' always starts at the left-face bar, because this side has no zero-overhang case.
                Dim kc_thep2 As Integer = CInt((ly_F - 100) / ((camxa + camya) / 2 - 1))
                Ve_Thep_Doc_Co_Cot_AR11(CInt(tc1x), CInt(tc1y), CInt(tc2x), CInt(tc2y), CInt(tc3x), CInt(tc3y), CInt(tc4x), CInt(tc4y), CInt(tc5x), CInt(tc5y2), CInt(tc6x), CInt(tc6y2), LA_TC(), 0, 0.41421123542850447, CInt((camxa + camya) / 2 - 1), kc_thep2, CInt(ptpx), CInt(ptpy))
                ' Stirrup count is the height from the base to the anchorage end divided by a_x,
                ' rounded by CInt. Height 1500, Neo_thep_MD()*dk_y = 240 and a_x = 150 give
                ' 1740/150 = 11.6, so 12.
                Dim so_dai1 As Integer = CInt((h_dm + h_cm + h_com + hm + Neo_thep_MD() * dk_y) / a_x)
                ' Unlike the other helpers, the base point is added into the coordinates here and
                ' 0, 0 is passed as the offset.
                Ve_Line_Ar(CInt(ptpx + ta4x), CInt(ptpy + ta4y), CInt(ptpx + tb4x), CInt(ptpy + tb4y), LA_TD(), 0, 0, so_dai1, CInt(a_x))
                Dim k1 As Integer
                ' One leader per stirrup position, each running up to a shared elbow left of
                ' column 1's right face. With limit 1740 and step 150, k1 takes 0, 150, ..., 1650:
                ' 12 leaders, matching so_dai1 in that case.
                For k1 = 0 To CInt(h_dm + h_cm + h_com + hm + Neo_thep_MD() * dk_y) Step CInt(a_x)
                    AddLeader(CInt(pk23tx - 120), 110 + k1, CInt(pk23tx - 120), CInt(pk23ty + 190), CInt(pk23tx + 300), CInt(pk23ty + 190), LA_DIM(), CInt(ptpx), CInt(ptpy))
                Next
                ' Mark 4's tag goes on the shared elbow. Mark 3 is tagged on a horizontal leader
                ' 350 above pk20ty that crosses column 1 from its right side to 300 past its left
                ' face.
                KyHieuR(pk23tx - 120, 110, pk23tx - 120, pk23ty + 190, pk23tx + 300, pk23ty + 190, LA_DIM(), caochu_MD(), kh_thep4, "4", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                KyHieuL(CInt(pk20tx + 50), CInt(pk20ty + 350), CInt(pk20tx + 50), CInt(pk20ty + 350), CInt(pk20tx - 300), CInt(pk20ty + 350), LA_DIM(), CInt(caochu_MD()), kh_thep3, "3", caochu_MD(), 0.7, LA_TEXT(), CInt(ptpx), CInt(ptpy))
                AddLeader(CInt(pk23tx - 50), CInt(pk20ty + 350), CInt(pk20tx + 50), CInt(pk20ty + 350), CInt(pk20tx - 300), CInt(pk20ty + 350), LA_DIM(), CInt(ptpx), CInt(ptpy))
                ' Column 2's stirrups and leaders follow the same rules with DEM_DDd and spacing
                ' DEM_DCf, tagged 6, and its bars are tagged 5.
                Dim so_dai2 As Integer = CInt((h_dm + h_cm + h_com + hm + Neo_thep_MD() * DEM_DDd) / DEM_DCf)
                Ve_Line_Ar(CInt(ptpx + tc4x), CInt(ptpy + tc4y), CInt(ptpx + td4x), CInt(ptpy + td4y), LA_TD(), 0, 0, so_dai2, CInt(DEM_DCf))
                Dim k2 As Integer
                For k2 = 0 To CInt(h_dm + h_cm + h_com + hm + Neo_thep_MD() * DEM_DDd) Step CInt(DEM_DCf)
                    AddLeader(CInt(pk5tx - 120), 110 + k2, CInt(pk5tx - 120), CInt(pk5ty + 190), CInt(pk5tx + 300), CInt(pk5ty + 190), LA_DIM(), CInt(ptpx), CInt(ptpy))
                Next
                KyHieuR(pk5tx - 120, 110, pk5tx - 120, pk5ty + 190, pk5tx + 300, pk5ty + 190, LA_DIM(), caochu_MD(), kh_thep6, "6", caochu_MD(), 0.7, LA_TEXT(), ptpx, ptpy)
                KyHieuL(CInt(pk24tx + 50), CInt(pk20ty + 350), CInt(pk24tx + 50), CInt(pk20ty + 350), CInt(pk24tx - 300), CInt(pk20ty + 350), LA_DIM(), CInt(caochu_MD()), kh_thep5, "5", caochu_MD(), 0.7, LA_TEXT(), CInt(ptpx), CInt(ptpy))
                AddLeader(CInt(pk5tx - 50), CInt(pk20ty + 350), CInt(pk24tx + 50), CInt(pk20ty + 350), CInt(pk24tx - 300), CInt(pk20ty + 350), LA_DIM(), CInt(ptpx), CInt(ptpy))
                ' "%%p" is AutoCAD's plus-minus code. The top level is marked ±0.00 and the base
                ' level shows the total depth divided by 1000 with a minus sign: 1500 gives "-1.5"
                ' (Double formatting, current culture).
                Insert_Block1(pk2dax, h_dm + h_cm + h_com + hm, "CAODO_SXC", ptpx, ptpy)
                AddTextSXC(pk2dax + 107, h_dm + h_cm + h_com + hm + 62, "%%p0.00", caochu_MD(), LA_TEXT(), 0.7, 0, ptpx, ptpy, False)
                Insert_Block1(pk2dax, 0, "CAODO_SXC", ptpx, ptpy)
                AddTextSXC(pk2dax + 107, 62, "-" & (h_dm + h_cm + h_com + hm) / 1000, caochu_MD(), LA_TEXT(), 0.7, 0, ptpx, ptpy, False)
                AddTextSXC(980, -900, "%%UMẶT CẮT A-A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, ptpx, ptpy, False)
                A1B2C3()
                ' The schedule's origin is 1500 right of the section's right edge and 450 above
                ' the section origin. ptbx holds a y value despite its name.
                Dim ptb As Decimal = CDec(ptpx + pk2dax + 1500)
                Dim ptbx As Decimal = ptpy + 450
                Insert_Block1(-150, 440, "TIEUDE.BTKD", ptb, ptbx)
                ' dvg1x = 6 gives six 90-high rows, one per bar mark. Vertical rules run from 90
                ' down to -450, and the -150..0 column is left for the rotated footing caption.
                Dim dvg1x As Decimal = 6
                Addline1(-150, 90, -150, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(0, 90, 0, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(100, 90, 100, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(705, 90, 705, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(830, 90, 830, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(1050, 90, 1050, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(1175, 90, 1175, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(1300, 90, 1300, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(1520, 90, 1520, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                Addline1(1740, 90, 1740, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                ' Inner row rules are drawn only in the 0..100 and 705..1740 columns. The 100..705
                ' band gets no horizontal lines here, and the full-width closing rule comes after
                ' the loop.
                For index As Decimal = 0 To dvg1x - 2
                    Addline1(0, -90 * index, 100, -90 * index, LA_BT(), ptb, ptbx)
                    Addline1(705, -90 * index, 1740, -90 * index, LA_BT(), ptb, ptbx)
                Next
                Addline1(-150, -90 * (dvg1x - 1), 1740, -90 * (dvg1x - 1), LA_BT(), ptb, ptbx)
                ' he_so_kl multiplies count × length × diameter² for each row's value in the sum
                ' stored with the polyline below.
                Dim he_so_kl As Decimal = 0.00000616537558266997D
                ' The footing count is converted implicitly from text, so non-numeric text throws
                ' here, after all geometry has already been added.
                Dim dwgx As Decimal = txt_sl_mong.Text
                AddTextSXC(-60, -210, "MÓNG ĐÔI (SL: " & dwgx & ")", 25, LA_TEXT(), 0.7, 90, ptb, ptbx, False)
                ' Row 1: bars run the footing length L minus the ddh_thep_t deduction at each end,
                ' have diameter DEM_DDf, and are counted across W at spacing DEM_DCfa. W = 1800
                ' with spacing 200 gives Round(10) = 10.
                Dim eds As Decimal = CDec(pk2dax - 2 * ddh_thep_t)
                Dim edsp As Decimal = CDec(DEM_DDf)
                Dim edse As Decimal = eds
                Dim edss As Decimal = CDec(Round(pk2day / DEM_DCfa + 1, 0))
                Add_TK_Type1_Ex_MD(ptb, ptbx, 1, edse, edsp, edss, dwgx)
                ' Row 2 swaps the directions: length W minus the two deductions, diameter
                ' DEM_DDfa, counted along L at spacing DEM_DCfb. This is the same count as the
                ' section's bar points.
                Dim eps As Decimal = CDec(pk2day - 2 * ddh_thep_t)
                Dim epsp As Decimal = CDec(DEM_DDfa)
                Dim epse As Decimal = eps
                Dim epss As Decimal = CDec(Round(pk2dax / DEM_DCfb + 1, 0))
                Add_TK_Type1_Ex_MD(ptb, ptbx - 90, 2, epse, epsp, epss, dwgx)
                ' Row 3: the bar length is the full height plus anchorage minus ddh_thep_t.
                ' thep_chan_Cot_MD() is passed as a separate leg and added into grds for the
                ' stored sum.
                Dim grd1 As Decimal = h_dm + h_cm + h_com + hm + Neo_thep_MD() * dk_x - ddh_thep_t
                Dim grd As Decimal = CDec(dk_x)
                Dim grds As Decimal = grd1 + thep_chan_Cot_MD()
                Dim grdse As Decimal = CDec(sl_x + sl_y)
                Add_TK_Type5_Ex_MD(ptb, ptbx - 180, 3, thep_chan_Cot_MD(), grd1, grd, grdse, dwgx)
                ' Row 4: the stirrup perimeter is twice the inset sides plus two 60 hooks. lx_BT =
                ' ly_2 = 400 with a 25 deduction gives 2*(350+350)+120 = 1520.
                Dim ek4 As Decimal = CDec(lx_BT - 2 * ddh_thep_t)
                Dim ky4 As Decimal = CDec(ly_2 - 2 * ddh_thep_t)
                Dim ek4k As Decimal = 60
                Dim ekdsth3 As Decimal = CDec(dk_y)
                Dim ek3thtong As Decimal = ((ek4 + ky4) * 2) + (ek4k * 2)
                ' Height 1500, deduction 25 and a_x = 150 give Round((1500-25-100)/150) + 1 =
                ' Round(9.17) + 1 = 10 stirrups.
                Dim ek4kss As Decimal = CDec(Round((h_dm + h_cm + h_com + hm - ddh_thep_t - 100) / a_x, 0) + 1)
                Add_TK_Type13_Ex_MD(ptb, ptbx - 270, 4, ek4, ky4, ek4k, ekdsth3, ek4kss, dwgx)
                ' Rows 5 and 6 repeat rows 3 and 4 for column 2, using DEM_DCd, camxa+camya, ly_F,
                ' DEM_DDd and DEM_DCf.
                Dim gr2d1 As Decimal = h_dm + h_cm + h_com + hm + Neo_thep_MD() * DEM_DCd - ddh_thep_t
                Dim gr2d As Decimal = CDec(DEM_DCd)
                Dim gr2ds As Decimal = gr2d1 + thep_chan_Cot_MD()
                Dim gr2dse As Decimal = CDec(camxa + camya)
                Add_TK_Type5_Ex_MD(ptb, ptbx - 360, 5, thep_chan_Cot_MD(), gr2d1, gr2d, gr2dse, dwgx)
                Dim ek6 As Decimal = CDec(ly_F - 2 * ddh_thep_t)
                Dim ky6 As Decimal = CDec(ly_2 - 2 * ddh_thep_t)
                Dim ek6k As Decimal = 60
                Dim ekdsth6 As Decimal = CDec(DEM_DDd)
                Dim ek6thtong As Decimal = ((ek6 + ky6) * 2) + (ek6k * 2)
                Dim ek6kss As Decimal = CDec(Round((h_dm + h_cm + h_com + hm - ddh_thep_t - 100) / DEM_DCf, 0) + 1)
                Add_TK_Type13_Ex_MD(ptb, ptbx - 450, 6, ek6, ky6, ek6k, ekdsth6, ek6kss, dwgx)

                ' A second plan copy is placed at the table's x (pt.X + L + 1500) and the plan's
                ' own y. It omits the footing rectangle because the tagged polyline below draws
                ' it.
                Dim dhmx As Double = pt.X + pk2dax + 1500
                hinh_vuong(pk1da, pk1db, pk3da, pk3db, LA_KHAC(), 0, dhmx, pt.Y)
                hinh_vuong(pk1ax, pk1ay, pk5ax, pk5ay, LA_KHAC(), 0, dhmx, pt.Y)
                hinh_vuong(pk1dx, pk1dy, pk3dx, pk3dy, LA_BT(), 0, dhmx, pt.Y)
                hinh_vuong(pk5dx, pk5dy, pk7dx, pk7dy, LA_BT(), 0, dhmx, pt.Y)
                Addline1(pk1t, pk1f, pk1ax, pk1ay, LA_KHAC(), dhmx, pt.Y)
                Addline1(pk4t, pk4f, pk2ax, pk2ay, LA_KHAC(), dhmx, pt.Y)
                Addline1(pk2t, pk2f, pk3ax, pk3ay, LA_KHAC(), dhmx, pt.Y)
                Addline1(pk3t, pk3f, pk5ax, pk5ay, LA_KHAC(), dhmx, pt.Y)
                Dim cct As New Polyline()
                If cct Is Nothing Then Return
                ' The polyline is built here in absolute coordinates, with dhmx and pt.Y added
                ' directly, because it does not go through the helpers. If db1 is the same
                ' database as db, tr1 nests inside tr and its polyline is kept only when tr
                ' commits at the end.
                Dim db1 As Database = HostApplicationServices.WorkingDatabase
                Using tr1 As Transaction = db1.TransactionManager.StartTransaction
                    Dim btr1 As BlockTableRecord = TryCast(tr1.GetObject(db1.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' Vertices follow the outer corners counter-clockwise, and Closed joins the
                    ' last corner back to the first.
                    cct.AddVertexAt(0, New Point2d(pk1t + dhmx, pk1f + pt.Y), 0, 0, 0)
                    cct.AddVertexAt(1, New Point2d(pk2t + dhmx, pk2f + pt.Y), 0, 0, 0)
                    cct.AddVertexAt(2, New Point2d(pk3t + dhmx, pk3f + pt.Y), 0, 0, 0)
                    cct.AddVertexAt(3, New Point2d(pk4t + dhmx, pk4f + pt.Y), 0, 0, 0)
                    cct.Closed = True
                    btr1.AppendEntity(cct)
                    tr1.AddNewlyCreatedDBObject(cct, True)
                    ' dt1x is the span from column 1's left face to column 2's right face. dt1y is
                    ' the column depth.
                    Dim dt1x As Double = lx_BT + ly_F
                    Dim dt1y As Double = ly_2
                    ' Each row value is count × length × he_so_kl × diameter², rounded to 2
                    ' decimals. The six rounded values are summed, so the total can differ from
                    ' rounding the raw sum.
                    Dim dtst1t As Decimal = edss * 1
                    Dim dtst2t As Decimal = edse * dtst1t
                    Dim dtst3t As Decimal = Round(dtst2t * he_so_kl * edsp ^ 2, 2)
                    Dim dtst1 As Decimal = epss * 1
                    Dim dtst2 As Decimal = epse * dtst1
                    Dim dtst3 As Decimal = Round(dtst2 * he_so_kl * epsp ^ 2, 2)
                    Dim dtst1f As Decimal = grdse * 1
                    Dim dtst2f As Decimal = grds * dtst1f
                    Dim dtst3f As Decimal = Round(dtst2f * he_so_kl * grd ^ 2, 2)
                    Dim dtst1s As Decimal = ek4kss * 1
                    Dim dtst2s As Decimal = ek3thtong * dtst1s
                    Dim dtst3s As Decimal = Round(dtst2s * he_so_kl * ekdsth3 ^ 2, 2)
                    Dim dtst1c As Decimal = gr2dse * 1
                    Dim dtst2c As Decimal = gr2ds * dtst1c
                    Dim dtst3c As Decimal = Round(dtst2c * he_so_kl * gr2d ^ 2, 2)
                    Dim dtst1sa As Decimal = ek6kss * 1
                    Dim dtst2sa As Decimal = ek6thtong * dtst1sa
                    Dim dtst3sa As Decimal = Round(dtst2sa * he_so_kl * ekdsth6 ^ 2, 2)
                    Dim SToandamb1k As Double = CDbl(dtst3t + dtst3 + dtst3f + dtst3s + dtst3c + dtst3sa)
                    ' The xdata holds, in order: b_lot, L, W, h_dm, h_cm, h_com, dt1x, dt1y and
                    ' the summed value. Anything reading it relies on this order.
                    Xdatas.AddXdata(cct, APP_XDATA_MONG_DON_MB, New Object() {b_lot, pk2dax, pk2day, h_dm, h_cm, h_com, dt1x, dt1y, SToandamb1k})
                    tr1.Commit()
                End Using
                ' The outer commit comes last. It keeps everything the helpers added and, when the
                ' databases are the same, the nested polyline.
                tr.Commit()
            End Using
        End Using
    End Sub

End Class
