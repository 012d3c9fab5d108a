' Draws a rectangular footing that carries two column rectangles into the active AutoCAD drawing,
' using values typed into the form. The drawing has a dimensioned plan with bar labels, a
' cross-section A-A placed 1500 above the plan, a six-row bar schedule and a second, bare plan
' outline beside them. VE_MONGDOI is the only entry point: it asks for an insertion point, locks
' the document, opens a transaction and parses the inputs into local numbers. Nearly every shape
' then comes from a helper call that gets local coordinates plus a base offset. Plan coordinates
' start at 0 at the footing's lower-left corner, with X1..X5 splitting the length and Y1..Y3 the
' width. The schedule's lengths and counts are reused to total the steel weight, which is stored
' as xdata on a closed outline polyline.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each text box must hold a number that CDbl accepts. A failed conversion throws after tr has
    ''' been opened, and tr is then disposed without Commit, so it aborts. The method returns
    ''' nothing; its result is the set of entities added to the drawing.
    ''' </summary>
    Public Sub VE_MONGDOI()

        ' ChonDiemChen gets the prompt and pt. Every plan call below adds pt.X and pt.Y to its
        ' local coordinates, and the section and table origins are built from them too.
        Call ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt móng đôi...")
        ' When SYS_GET_OUT2 is True after the pick, the form is shown again and nothing is drawn.
        ' This check runs before the lock and the transaction are opened.
        If SYS_GET_OUT2 = True Then
            Me.Show() : Exit Sub
        End If
        ' The lock covers all the drawing work and is released by the outer Using only after tr
        ' has committed or been disposed.
        Using currentDocLock As DocumentLock = DOC().LockDocument
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = acDoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' X1..X5 are, from the left, the overhang, left column, gap, right column and
                ' overhang along the length. Y1..Y3 are the band below the columns, the column
                ' width and the band above. Hdm, Hcm, Hcom and Hg are the section heights stacked
                ' upward from 0.
                Dim X1 As Double = CDbl(txt_X1.Text)
                Dim X2 As Double = CDbl(txt_X2.Text)
                Dim X3 As Double = CDbl(txt_X3.Text)
                Dim X4 As Double = CDbl(txt_X4.Text)
                Dim X5 As Double = CDbl(txt_X5.Text)
                Dim Y1 As Double = CDbl(txt_Y1.Text)
                Dim Y2 As Double = CDbl(txt_Y2.Text)
                Dim Y3 As Double = CDbl(txt_Y3.Text)
                Dim Hg As Double = CDbl(txt_Hg.Text)
                Dim Hcom As Double = CDbl(txt_Hcom.Text)
                Dim Hcm As Double = CDbl(txt_Hcm.Text)
                Dim Hdm As Double = CDbl(txt_Hdm.Text)
                Dim btl As Double = CDbl(txt_btl.Text)
                ' a2 is subtracted twice from each schedule bar length and from the loop sides. a1
                ' sets how far the column dots and diagonals sit inside the column faces in the
                ' plan (a1 + 25).
                Dim a2 As Double = CDbl(bv_thep_mong)
                Dim a1 As Double = CDbl(bv_thep)
                Dim a3 As Double = 50.0

                '=======================================NGANG -> Y1,Y2,Y3 , DOC -> X1,X2,X3
                Dim sl_cx3 As Double = CDbl(txt_SL_Cx3.Text)
                ' The _3 inputs and a4 belong to the left column; the _5 inputs and a6 belong to
                ' the right column.
                Dim sl_cy3 As Double = CDbl(txt_SL_Cy3.Text)
                Dim dk_cx3 As Double = CDbl(txt_DK_Thep3.Text)
                Dim dk_cy3 As Double = CDbl(txt_DK_Thep4.Text)
                Dim a4 As Double = CDbl(txt_a4.Text)

                Dim sl_cx5 As Double = CDbl(txt_SL_Cx5.Text)
                Dim sl_cy5 As Double = CDbl(txt_SL_Cy5.Text)
                Dim dk_cx5 As Double = CDbl(txt_DK_Thep5.Text)
                Dim dk_cy5 As Double = CDbl(txt_DK_Thep6.Text)
                Dim a6 As Double = CDbl(txt_a6.Text)
                'X1
                Dim FaX1 As Double = CDbl(txt_FaX1.Text)
                Dim a_X1 As Double = CDbl(txt_a_X1.Text)

                Dim FaY2 As Double = CDbl(txt_FaY2.Text)
                Dim a_y2 As Double = CDbl(txt_a_Y2.Text)

                '==========================CHU THICH THEP
                Dim A1_T1_1 As String = "%%c" & FaX1 & ky_hieu_rai_thep_MD() & a_X1
                Dim A1_T2_1 As String = "%%c" & FaY2 & ky_hieu_rai_thep_MD() & a_y2
                ' + binds tighter than &, so the two counts are added before concatenation: sl_cx3
                ' = 4, sl_cy3 = 4 and dk_cx3 = 16 give "8%%c16".
                Dim A2_T2_1 As String = sl_cx3 + sl_cy3 & "%%c" & dk_cx3
                Dim A2_T4_1 As String = "%%c" & dk_cy3 & ky_hieu_rai_thep_MD() & a4
                Dim A2_T6_1 As String = sl_cx5 + sl_cy5 & "%%c" & dk_cx5
                Dim A2_T8_1 As String = "%%c" & dk_cy5 & ky_hieu_rai_thep_MD() & a6

                Dim CTRAI1_1 As Double = 0
                Dim CTRAI2_1 As Double = 0

                ' The footing corners are (0,0), (total X,0), (total X,total Y) and (0,total Y).
                ' The same pairs are reused for the ground lines and for the outline polyline at
                ' the end.
                Dim BTABTTRAI_1 As Double = X1 + X2 + X3 + X4 + X5
                Dim BTABTTRAI1_1 As Double = 0

                'CD MONG

                Dim BTABTTRAI_2 As Double = X1 + X2 + X3 + X4 + X5
                Dim BTABTTRAI1_2 As Double = Y1 + Y2 + Y3
                Dim BTABTTRAI2_2 As Double = 0
                Dim BTABTTRAI3_2 As Double = Y1 + Y2 + Y3

                'MONG TRAI VA PHAI

                Dim KTCTFTRAI_1 As Double = X1
                Dim KTCTFTRAI1_1 As Double = Y1
                Dim KTCTFTRAI_2 As Double = X1 + X2
                Dim KTCTFTRAI1_2 As Double = Y1
                Dim KTCTFTRAI_3 As Double = X1 + X2
                Dim KTCTFTRAI1_3 As Double = Y1 + Y2
                Dim KTCTFTRAI_4 As Double = X1
                Dim KTCTFTRAI1_4 As Double = Y1 + Y2

                ' The right column starts X3 past the left column, is X4 wide, and leaves X5 to
                ' the footing's right edge.
                Dim KTCTGTRAI_5 As Double = X1 + X2 + X3
                Dim KTCTGTRAI1_5 As Double = Y1
                Dim KTCTGTRAI_6 As Double = X1 + X2 + X3 + X4
                Dim KTCTGTRAI1_6 As Double = Y1
                Dim KTCTGTRAI_7 As Double = X1 + X2 + X3 + X4
                Dim KTCTGTRAI1_7 As Double = Y1 + Y2
                Dim KTCTGTRAI_8 As Double = X1 + X2 + X3
                Dim KTCTGTRAI1_8 As Double = Y1 + Y2

                ' The outer rectangle is grown by btl on every side. Its left x and bottom y (both
                ' -btl) also anchor the dimension chains and the A-A marks.
                Dim KCXTRAI_1 As Double = -btl
                Dim KCXTRAI1_1 As Double = -btl
                Dim KCXPHAI_1 As Double = X1 + X2 + X3 + X4 + X5 + btl
                Dim KCXPHAI1_1 As Double = -btl
                Dim KCYTRAI_2 As Double = X1 + X2 + X3 + X4 + X5 + btl
                Dim KCYTRAI1_2 As Double = Y1 + Y2 + Y3 + btl
                Dim KCYPHAI_2 As Double = -btl
                Dim KCYPHAI1_2 As Double = Y1 + Y2 + Y3 + btl

                'DAT KHO DUOI EX->

                Dim kT As Double = 0 'Thung
                Dim kP As Double = 0 'Thung
                Dim KT1 As Double = 0 'tieu de
                Dim KP1 As Double = 0 'tieu de

                ' Each offset is 50, or 0 on a side whose overhang (X1, X5, Y1 or Y3) is zero, so
                ' the outer ring and the section slopes meet the column faces only on that side.
                kT = 50 : kP = 50 : KT1 = 50 : KP1 = 50
                If X1 = 0 Then kT = 0
                If X5 = 0 Then kP = 0
                If Y1 = 0 Then KT1 = 0
                If Y3 = 0 Then KP1 = 0

                ' The inner ring surrounds both columns. With X1 = 500, X2 = 300, X3 = 1000, X4 =
                ' 300, Y1 = 400, Y2 = 300 and every offset 50, it spans (450,350) to (2150,750).
                Dim X_ex_t As Double = X1 - kT
                Dim Y_ey_t As Double = Y1 - KT1
                Dim X_ex_p As Double = X1 + X2 + X3 + X4 + kP
                Dim Y_ey_p As Double = Y1 - KT1
                Dim X_ex As Double = X1 + X2 + X3 + X4 + kP
                Dim Y_ey As Double = Y1 + Y2 + KP1
                Dim X_ex1 As Double = X1 - kT
                Dim Y_ey1 As Double = Y1 + Y2 + KP1


                ' Plan outlines are drawn in this order: footing, outer btl rectangle, inner ring,
                ' left column, right column.
                hinh_vuong(CTRAI1_1, CTRAI2_1, BTABTTRAI_2, BTABTTRAI1_2, LA_BT(), 0, pt.X, pt.Y)
                hinh_vuong(KCXTRAI_1, KCXTRAI1_1, KCYTRAI_2, KCYTRAI1_2, LA_KHAC(), 0, pt.X, pt.Y)
                hinh_vuong(X_ex_t, Y_ey_t, X_ex, Y_ey, LA_KHAC(), 0, pt.X, pt.Y)
                hinh_vuong(KTCTFTRAI_1, KTCTFTRAI1_1, KTCTFTRAI_3, KTCTFTRAI1_3, LA_BT(), 0, pt.X, pt.Y)
                hinh_vuong(KTCTGTRAI_5, KTCTGTRAI1_5, KTCTGTRAI_7, KTCTGTRAI1_7, LA_BT(), 0, pt.X, pt.Y)

                'GIOI HAN VUNG DAT
                Addline1(CTRAI1_1, CTRAI2_1, X_ex_t, Y_ey_t, LA_KHAC(), pt.X, pt.Y, Nothing)
                Addline1(BTABTTRAI2_2, BTABTTRAI3_2, X_ex1, Y_ey1, LA_KHAC(), pt.X, pt.Y, Nothing)
                Addline1(BTABTTRAI_1, BTABTTRAI1_1, X_ex_p, Y_ey_p, LA_KHAC(), pt.X, pt.Y, Nothing)
                Addline1(BTABTTRAI_2, BTABTTRAI1_2, X_ex, Y_ey, LA_KHAC(), pt.X, pt.Y, Nothing)

                ' The total length and width are reused as the anchor for the block, the bar
                ' labels, the section level marks and the table offset.
                Dim ChieuDaiBlock As Double = X1 + X2 + X3 + X4 + X5
                Dim ChieuDaiBlock1 As Double = Y1 + Y2 + Y3
                ' Uses the first band the total width fits into. For example, 1100 is above 1000
                ' but at most 1200, so "X1200" is inserted, with the total length and width as the
                ' first two arguments.
                If (ChieuDaiBlock1 <= 1000) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1000", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 1200) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1200", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 1400) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1400", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 1600) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1600", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 1800) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1800", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 2000) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X2000", pt.X, pt.Y)
                ElseIf (ChieuDaiBlock1 <= 2200) Then
                    Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X2200", pt.X, pt.Y)
                Else : Insert_Block1(ChieuDaiBlock, ChieuDaiBlock1, "X1000", pt.X, pt.Y)
                End If


                'Them Text
                AddTextSXC(ChieuDaiBlock - 509, ChieuDaiBlock1 + 227, A1_T1_1, caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddTextSXC(ChieuDaiBlock + 120, ChieuDaiBlock1 - 237, A1_T2_1, caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)

                ' Mark numbers 1 and 2 sit beside their labels at the same kind of fixed offsets.
                AddTextSXC(ChieuDaiBlock - 606, ChieuDaiBlock1 + 169, "1", caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddTextSXC(ChieuDaiBlock + 525, ChieuDaiBlock1 - 286, "2", caochu_MD(), LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)

                'Ve thep to mau
                VeDaiHCN(KTCTFTRAI_1, KTCTFTRAI1_1, KTCTFTRAI_3, KTCTFTRAI1_3, LA_TD(), 2, a1, pt.X, pt.Y)
                VeDaiHCN(KTCTGTRAI_5, KTCTGTRAI1_5, KTCTGTRAI_7, KTCTGTRAI1_7, LA_TD(), 2, a1, pt.X, pt.Y)

                ' Each column gets two calls over the same inset area. One passes counts 2 and
                ' sl_cy/2 + 2; the other passes sl_cx/2 and 2. The right column uses X4 and the _5
                ' counts.
                Hacth_Array2(KTCTFTRAI_1 + a1 + 25, KTCTFTRAI1_1 + a1 + 25, 15, LA_TC(), LA_TC(), 2, sl_cy3 / 2 + 2, X2 - (2 * (a1 + 25)), Y2 - (2 * (a1 + 25)), pt.X, pt.Y)
                Hacth_Array2(KTCTFTRAI_1 + a1 + 25, KTCTFTRAI1_1 + a1 + 25, 15, LA_TC(), LA_TC(), sl_cx3 / 2, 2, X2 - (2 * (a1 + 25)), Y2 - (2 * (a1 + 25)), pt.X, pt.Y)
                Hacth_Array2(KTCTGTRAI_5 + a1 + 25, KTCTGTRAI1_5 + a1 + 25, 15, LA_TC(), LA_TC(), 2, sl_cy5 / 2 + 2, X4 - (2 * (a1 + 25)), Y2 - (2 * (a1 + 25)), pt.X, pt.Y)
                Hacth_Array2(KTCTGTRAI_5 + a1 + 25, KTCTGTRAI1_5 + a1 + 25, 15, LA_TC(), LA_TC(), sl_cx5 / 2, 2, X4 - (2 * (a1 + 25)), Y2 - (2 * (a1 + 25)), pt.X, pt.Y)

                'Cao do
                AddDimSXC(KCXTRAI_1, KCXTRAI1_1 - 100, CTRAI1_1, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(CTRAI1_1, KCXTRAI1_1 - 100, KTCTFTRAI_1, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(KTCTFTRAI_1, KCXTRAI1_1 - 100, KTCTFTRAI_2, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(KTCTFTRAI_2, KCXTRAI1_1 - 100, KTCTGTRAI_5, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(KTCTGTRAI_5, KCXTRAI1_1 - 100, KTCTGTRAI_6, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(KTCTGTRAI_6, KCXTRAI1_1 - 100, BTABTTRAI_1, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(BTABTTRAI_1, KCXTRAI1_1 - 100, KCXPHAI_1, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim(), 0, pt.X, pt.Y, 0)

                ' Overall length from 0 to total X, placed a further 200 below the chain.
                AddDimSXC(CTRAI1_1, KCXTRAI1_1 - 100, BTABTTRAI_1, KCXTRAI1_1 - 100, 0, (KCXTRAI1_1 - 100) - kc2dim() - 200, 0, pt.X, pt.Y, 0)

                'Ngang
                AddDimSXC(KCXTRAI_1 - 100, KCXTRAI1_1, KCXTRAI_1 - 100, CTRAI2_1, (KCXTRAI_1 - 100) - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(KCXTRAI_1 - 100, CTRAI2_1, KCXTRAI_1 - 100, KTCTFTRAI1_1, (KCXTRAI_1 - 100) - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(KCXTRAI_1 - 100, KTCTFTRAI1_1, KCXTRAI_1 - 100, KTCTFTRAI1_4, (KCXTRAI_1 - 100) - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(KCXTRAI_1 - 100, KTCTFTRAI1_4, KCXTRAI_1 - 100, BTABTTRAI3_2, (KCXTRAI_1 - 100) - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(KCXTRAI_1 - 100, BTABTTRAI3_2, KCXTRAI_1 - 100, KCYPHAI1_2, (KCXTRAI_1 - 100) - kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(KCXTRAI_1 - 100, CTRAI2_1, KCXTRAI_1 - 100, BTABTTRAI3_2, (KCXTRAI_1 - 100) - kc2dim() - 200, 0, 90, pt.X, pt.Y, 0)

                'Ve truc
                Addline1(KTCTFTRAI_1 + a1 + 25, KTCTFTRAI1_1 + a1 + 25, KTCTFTRAI_3 - a1 - 25, KTCTFTRAI1_3 - a1 - 25, LA_KHAC(), pt.X, pt.Y, Nothing)
                Addline1(KTCTFTRAI_4 + a1 + 25, KTCTFTRAI1_4 - a1 - 25, KTCTFTRAI_2 - a1 - 25, KTCTFTRAI1_2 + a1 + 25, LA_KHAC(), pt.X, pt.Y, Nothing)
                'Ky hieu cot
                KHT_tren_trai_1(KTCTFTRAI_1 + X2 / 2, KTCTFTRAI1_1 + Y2 / 2, 0, LA_DIM(), caochu_MD(), A2_T2_1, "3", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)
                KHT_duoi_trai_1(KTCTFTRAI_1 + X2 / 2, KTCTFTRAI1_1 + a1, 0, LA_DIM(), caochu_MD(), A2_T4_1, "4", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)

                ' The same diagonals and labels 5 and 6 are repeated for the right column.
                Addline1(KTCTGTRAI_5 + a1 + 25, KTCTGTRAI1_5 + a1 + 25, KTCTGTRAI_7 - a1 - 25, KTCTGTRAI1_7 - a1 - 25, LA_KHAC(), pt.X, pt.Y, Nothing)
                Addline1(KTCTGTRAI_8 + a1 + 25, KTCTGTRAI1_8 - a1 - 25, KTCTGTRAI_6 - a1 - 25, KTCTGTRAI1_6 + a1 + 25, LA_KHAC(), pt.X, pt.Y, Nothing)
                'Ky hieu cot
                KHT_tren_trai_1(KTCTGTRAI_5 + X4 / 2, KTCTGTRAI1_5 + Y2 / 2, 0, LA_DIM(), caochu_MD(), A2_T6_1, "5", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)
                KHT_duoi_trai_1(KTCTGTRAI_5 + X4 / 2, KTCTGTRAI1_5 + a1, 0, LA_DIM(), caochu_MD(), A2_T8_1, "6", caochu_MD(), 0.7, LA_TEXT(), pt.X, pt.Y)

                ' Section A-A marks: on each side, a short polyline and the letter sit 50 above
                ' the columns' top face (Y1+Y2+50), between 200 and 50 outside the outer
                ' rectangle.
                AddPL2(KCXTRAI_1 - 200, KTCTFTRAI1_4 + 50, KCXTRAI_1 - 50, KTCTFTRAI1_4 + 50, LA_KHAC(), 2, pt.X, pt.Y)
                AddTextSXC(KCXTRAI_1 - 160, KTCTFTRAI1_4 + 50 + 20, "A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                AddPL2(KCXPHAI_1 + 200, KTCTFTRAI1_4 + 50, KCXPHAI_1 + 50, KTCTFTRAI1_4 + 50, LA_KHAC(), 2, pt.X, pt.Y)
                AddTextSXC(KCXPHAI_1 + 90, KTCTFTRAI1_4 + 50 + 20, "A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
                ' Titles are placed at fixed offsets from the base point and do not scale with the
                ' footing.
                AddTextSXC(880, -900, "%%UMẶT BẰNG MÓNG ĐÔI", caochu_MD() + 30, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)

                '-----------------------------------------MẶT CẮT A-A------------------------------
                Dim toadoCT As Decimal = 0, toadoCTy As Decimal = 0
                ' Section points are numbered counterclockwise from the lower-right corner (point
                ' 1). Heights stack Hdm, Hcm, Hcom and Hg from 0. Points 9, 10, 13 and 14 rise 100
                ' above the top to form column stubs. The Double sums are converted to Decimal on
                ' assignment.
                Dim toadocx1 As Decimal = X1 + X2 + X3 + X4 + X5, toadocy1 As Decimal = 0
                Dim toadocx2 As Decimal = X1 + X2 + X3 + X4 + X5, toadocy2 As Decimal = Hdm
                Dim toadocx3 As Decimal = X1 + X2 + X3 + X4 + kP, toadocy3 As Decimal = Hdm + Hcm
                Dim toadocx4 As Decimal = X1 + X2 + X3 + X4, toadocy4 As Decimal = Hdm + Hcm
                Dim toadocx5 As Decimal = X1 + X2 + X3 + X4, toadocy5 As Decimal = Hdm + Hcm + Hcom
                Dim toadocx6 As Decimal = X1 + X2 + X3 + X4 + X5, toadocy6 As Decimal = Hdm + Hcm + Hcom
                Dim toadocx7 As Decimal = X1 + X2 + X3 + X4 + X5, toadocy7 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx8 As Decimal = X1 + X2 + X3 + X4, toadocy8 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx9 As Decimal = X1 + X2 + X3 + X4, toadocy9 As Decimal = Hdm + Hcm + Hcom + Hg + 100
                Dim toadocx10 As Decimal = X1 + X2 + X3, toadocy10 As Decimal = Hdm + Hcm + Hcom + Hg + 100
                Dim toadocx11 As Decimal = X1 + X2 + X3, toadocy11 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx12 As Decimal = X1 + X2, toadocy12 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx13 As Decimal = X1 + X2, toadocy13 As Decimal = Hdm + Hcm + Hcom + Hg + 100
                Dim toadocx14 As Decimal = X1, toadocy14 As Decimal = Hdm + Hcm + Hcom + Hg + 100
                Dim toadocx15 As Decimal = X1, toadocy15 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx16 As Decimal = 0, toadocy16 As Decimal = Hdm + Hcm + Hcom + Hg
                Dim toadocx17 As Decimal = 0, toadocy17 As Decimal = Hdm + Hcm + Hcom
                Dim toadocx18 As Decimal = X1, toadocy18 As Decimal = Hdm + Hcm + Hcom
                Dim toadocx19 As Decimal = X1, toadocy19 As Decimal = Hdm + Hcm
                ' Point 20 uses the same kT as the plan ring, so with X1 = 0 the slope from point
                ' 21 runs straight to the column face. Point 3 does the same on the right with kP.
                Dim toadocx20 As Decimal = X1 - kT, toadocy20 As Decimal = Hdm + Hcm
                Dim toadocx21 As Decimal = 0, toadocy21 As Decimal = Hdm
                Dim toadocx22 As Decimal = X1 + X2, toadocy22 As Decimal = Hdm + Hcm
                Dim toadocx23 As Decimal = X1 + X2 + X3, toadocy23 As Decimal = Hdm + Hcm
                Dim toadocx24 As Decimal = X1 + X2 + X3, toadocy24 As Decimal = Hdm + Hcm + Hcom
                Dim toadocx25 As Decimal = X1 + X2, toadocy25 As Decimal = Hdm + Hcm + Hcom
                ' Points 26–29 form the btl-padded base strip, running from -btl to total X + btl
                ' and down to -btl.
                Dim toadocx26 As Decimal = -btl, toadocy26 As Decimal = 0
                Dim toadocx27 As Decimal = -btl, toadocy27 As Decimal = -btl
                Dim toadocx28 As Decimal = X1 + X2 + X3 + X4 + X5 + btl, toadocy28 As Decimal = -btl
                Dim toadocx29 As Decimal = X1 + X2 + X3 + X4 + X5 + btl, toadocy29 As Decimal = 0
                Dim goc_X As Decimal = pt.X
                ' The section origin is at the footing's left end, 1500 above the plan's top edge.
                Dim goc_Y As Decimal = pt.Y + Y1 + Y2 + Y3 + 1500

                ' The base strip is hatched with AR-CONC and then outlined using the same two
                ' corners.
                HacthHCN(toadocx26, toadocy26, toadocx28, toadocy28, LA_KHAC(), LA_KHAC(), "AR-CONC", False, hatch_bt_MD(), goc_X, goc_Y)
                hinh_vuong(toadocx26, toadocy26, toadocx28, toadocy28, LA_KHAC(), 0, goc_X, goc_Y)

                ' Draws the outline from point to point, starting with the origin to point 21. The
                ' pairs 17–16, 14–13, 10–9 and 6–7 are skipped here and passed to NetCatX and
                ' NetCatY below. The last call closes the bottom from the origin to point 1.
                Addline1(toadoCT, toadoCTy, toadocx21, toadocy21, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx21, toadocy21, toadocx20, toadocy20, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx20, toadocy20, toadocx19, toadocy19, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx19, toadocy19, toadocx18, toadocy18, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx18, toadocy18, toadocx17, toadocy17, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx16, toadocy16, toadocx15, toadocy15, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx15, toadocy15, toadocx14, toadocy14, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx13, toadocy13, toadocx12, toadocy12, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx12, toadocy12, toadocx11, toadocy11, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx11, toadocy11, toadocx10, toadocy10, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx9, toadocy9, toadocx8, toadocy8, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx8, toadocy8, toadocx7, toadocy7, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx6, toadocy6, toadocx5, toadocy5, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx5, toadocy5, toadocx4, toadocy4, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx4, toadocy4, toadocx3, toadocy3, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx3, toadocy3, toadocx2, toadocy2, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadocx2, toadocy2, toadocx1, toadocy1, LA_BT(), goc_X, goc_Y, Nothing)
                Addline1(toadoCT, toadoCTy, toadocx1, toadocy1, LA_BT(), goc_X, goc_Y, Nothing)

                Dim vitriCot As Decimal
                ' vitriCot is the larger of the two end overhangs; X1 = 500 and X5 = 300 give 500.
                If (X1 > X5) Then

                    vitriCot = X1

                Else
                    vitriCot = X5
                End If
                '>>>>>>>>>>>>>>>>>>> Thep mg>>>>>>>
                If (X3 < 2 * vitriCot) Then

                    Call hinh_vuong(toadocx25, toadocy25, toadocx23, toadocy23, LA_BT(), 0, goc_X, goc_Y)
                ElseIf X3 = 2 * vitriCot Then

                    '------------------------
                    Dim toadoxg1 As Decimal = toadocx25 + (X3 / 2), toadoyg1 As Decimal = toadocy21
                    Call Addline1(toadocx22, toadocy22, toadocx25, toadocy25, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx25, toadocy25, toadocx24, toadocy24, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx24, toadocy24, toadocx23, toadocy23, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx23, toadocy23, toadocx23 - 50, toadocy23, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx23 - 50, toadocy23, toadoxg1, toadoyg1, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadoxg1, toadoyg1, toadocx22 + 50, toadocy22, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx22 + 50, toadocy22, toadocx22, toadocy22, LA_BT(), goc_X, goc_Y, Nothing)
                    '------------------------
                ElseIf X1 = 0 Then

                    Call hinh_vuong(toadocx25, toadocy25, toadocx23, toadocy23, LA_BT(), 0, goc_X, goc_Y)
                ElseIf X5 = 0 Then

                    Call hinh_vuong(toadocx25, toadocy25, toadocx23, toadocy23, LA_BT(), 0, goc_X, goc_Y)
                Else

                    '--------------------------
                    Dim toadoxg1 As Decimal = X1 + X2 + X1, toadoyg1 As Decimal = toadocy21
                    Dim toadoxg2 As Decimal = X1 + X2 + X3 - X5, toadoyg2 As Decimal = toadocy21

                    Call Addline1(toadocx22, toadocy22, toadocx25, toadocy25, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx25, toadocy25, toadocx24, toadocy24, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx24, toadocy24, toadocx23, toadocy23, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx23, toadocy23, toadocx23 - 50, toadocy23, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx23 - 50, toadocy23, toadoxg2, toadoyg2, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadoxg2, toadoyg2, toadoxg1, toadoyg1, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadoxg1, toadoyg1, toadocx22 + 50, toadocy22, LA_BT(), goc_X, goc_Y, Nothing)
                    Call Addline1(toadocx22 + 50, toadocy22, toadocx22, toadocy22, LA_BT(), goc_X, goc_Y, Nothing)

                    '-----------------------
                End If

                ' Gaps left open in the outline: the two 100-tall column stubs go to NetCatX, and
                ' the left and right edges of the Hg layer go to NetCatY.
                NetCatX(toadocx14, toadocy14, toadocx13, toadocy13, LA_KHAC(), 30, goc_X, goc_Y)
                NetCatX(toadocx10, toadocy10, toadocx9, toadocy9, LA_KHAC(), 30, goc_X, goc_Y)

                NetCatY(toadocx17, toadocy17, toadocx16, toadocy16, LA_KHAC(), 30, goc_X, goc_Y)
                NetCatY(toadocx6, toadocy6, toadocx7, toadocy7, LA_KHAC(), 30, goc_X, goc_Y)

                'D
                If (thep_duoi_x.Checked = False) Then
                    AddPL4(toadoCT + 70, toadoCTy + 60, toadoCT + 30, toadoCTy + 30, toadocx1 - 30, toadocy1 + 30, toadocx1 - 70, toadocy1 + 60, LA_TC(), 0, False, goc_X, goc_Y + 30, Nothing)

                    ' Bar-2 dots spread over the length less 80 at each end, as many as the
                    ' schedule counts: total length / bar-2 spacing + 1, rounded.
                    Dim sl_mg As Decimal = Math.Round(((X1 + X2 + X3 + X4 + X5) / a_y2) + 1, 0)


                    Hacth_Array2(toadoCT + 80, toadoCTy + 45, 15, LA_TC(), LA_TC(), sl_mg, 0, (X1 + X2 + X3 + X4 + X5) - 160, 0, goc_X, goc_Y)

                    KHT_duoi_phai_1(toadoCT + 80, toadoCTy + 45, 0, LA_DIM(), caochu_MD(), A1_T2_1, "2", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)

                    KHT_tren_trai_1(toadocx1 - 180, toadocy1 + 60, 0, LA_DIM(), caochu_MD(), A1_T1_1, "1", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)
                Else
                    ' The dot count here uses the same formula as the schedule's row 2, so the
                    ' section and the table agree.
                    AddPL4(toadoCT + 70, toadoCTy + 60, toadoCT + 30, toadoCTy + 30, toadocx1 - 30, toadocy1 + 30, toadocx1 - 70, toadocy1 + 60, LA_TC(), 0, False, goc_X, goc_Y, Nothing)
                    Dim sl_mn As Decimal = Math.Round(((X1 + X2 + X3 + X4 + X5) / a_y2) + 1, 0)


                    Hacth_Array2(toadoCT + 80, toadoCTy + 45, 15, LA_TC(), LA_TC(), sl_mn, 0, (X1 + X2 + X3 + X4 + X5) - 160, 0, goc_X, goc_Y)


                    KHT_duoi_phai_1(toadoCT + 80, toadoCTy + 45, 0, LA_DIM(), caochu_MD(), A1_T2_1, "2", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)

                    KHT_tren_trai_1(toadocx1 - 180, toadocy1 + 30, 0, LA_DIM(), caochu_MD(), A1_T1_1, "1", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)

                End If

                'Thep don
                Addline1(toadocx16, toadocy16 - 30, toadocx7, toadocy7 - 30, LA_TC(), goc_X, goc_Y, Nothing)
                Addline1(toadocx17, toadocy17 + 30, toadocx6, toadocy6 + 30, LA_TC(), goc_X, goc_Y, Nothing)
                'Cao do DEP
                AddDimSXC(toadocx27, toadocy27 - 100, toadoCT, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadoCT, toadocy27 - 100, toadocx19, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadocx19, toadocy27 - 100, toadocx22, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadocx22, toadocy27 - 100, toadocx23, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadocx23, toadocy27 - 100, toadocx4, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadocx4, toadocy27 - 100, toadocx2, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)
                AddDimSXC(toadocx2, toadocy27 - 100, toadocx28, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim(), 0, goc_X, goc_Y, 0)

                AddDimSXC(toadocx27, toadocy27 - 100, toadocx28, toadocy27 - 100, 0, (toadocy27 - 100) - kc2dim() - 200, 0, goc_X, goc_Y, 0)

                ' Vertical chain left of the base measuring btl, Hdm, Hcm, Hcom and Hg, then the
                ' overall height from -btl to the top.
                AddDimSXC(toadocx27 - 100, toadocy27, toadocx26 - 100, toadocy26, (toadocx26 - 100) - kc2dim(), 0, 90, goc_X, goc_Y, 0)
                AddDimSXC(toadocx27 - 100, toadocy26, toadocx26 - 100, toadocy21, (toadocx26 - 100) - kc2dim(), 0, 90, goc_X, goc_Y, 0)
                AddDimSXC(toadocx27 - 100, toadocy21, toadocx26 - 100, toadocy20, (toadocx26 - 100) - kc2dim(), 0, 90, goc_X, goc_Y, 0)
                AddDimSXC(toadocx27 - 100, toadocy20, toadocx26 - 100, toadocy17, (toadocx26 - 100) - kc2dim(), 0, 90, goc_X, goc_Y, 0)
                AddDimSXC(toadocx27 - 100, toadocy17, toadocx26 - 100, toadocy16, (toadocx26 - 100) - kc2dim(), 0, 90, goc_X, goc_Y, 0)
                AddDimSXC(toadocx27 - 100, toadocy27, toadocx26 - 100, toadocy16, (toadocx26 - 100) - kc2dim() - 200, 0, 90, goc_X, goc_Y, 0)


                ' Anchors for the bar at the left column's left face (point 19). The hook reaches
                ' toadocy15 plus Neo_thep_MD() × dk_cx3, and the _2l values use twice that length.
                Dim tieude As Decimal = toadocx19 - 210, toado1 As Decimal = toadoCTy + 90
                Dim tieude1 As Decimal = toadocx19 - 250, toado11 As Decimal = toadoCTy + 60

                Dim tieude_x As Decimal = toadocx19, toado_x As Decimal = toadoCTy + 60
                Dim tieude1_x As Decimal = toadocx19 + 50, toado11_x As Decimal = toadoCTy + 110
                Dim tieude_x1 As Decimal = toadocx19 + 50, toado1_x As Decimal = toadocy15 + Neo_thep_MD() * dk_cx3, toado_2l As Decimal = toadocy15 + 2 * Neo_thep_MD() * dk_cx3
                Dim tieude_2l1 As Decimal = toadocx19 + 50 + 45, toado_2l1 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx3 - 50, toado_3l1 As Decimal = toadocy15 + 2 * Neo_thep_MD() * dk_cx3 - 50

                ' The same anchors built around point 22, the left column's right face, with every
                ' x offset changing sign.
                Dim tieude_2 As Decimal = toadocx22 + 210, toado1_2 As Decimal = toadoCTy + 90
                Dim tieude1_2 As Decimal = toadocx22 + 250, toado11_2 As Decimal = toadoCTy + 60
                Dim tieude_x_2 As Decimal = toadocx22, toado_x_2 As Decimal = toadoCTy + 60
                Dim tieude1_x_2 As Decimal = toadocx22 - 50, toado11_x_2 As Decimal = toadoCTy + 110
                Dim tieude_x1_2 As Decimal = toadocx22 - 50, toado1_x_2 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx3
                Dim tieude_2l1_2 As Decimal = toadocx22 - 50 - 45, toado_2l1_2 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx3 - 50

                'Thep doc co cot
                If (X1 = 0) Then
                    Ve_Thep_Doc_Co_Cot1(tieude_2 - X2 + 100, toado1_2, tieude1_2 - X2 + 100, toado11_2, tieude_x_2 - X2 + 100, toado_x_2, tieude1_x_2 - X2 + 100, toado11_x_2, tieude_x1_2 - X2 + 100, toado1_x_2, tieude_2l1_2 - X2 + 100, toado_2l1_2, LA_TC(), 0, -0.41421123542850447, goc_X, goc_Y)
                Else
                    Ve_Thep_Doc_Co_Cot1(tieude, toado1, tieude1, toado11, tieude_x, toado_x, tieude1_x, toado11_x, tieude_x1, toado1_x, tieude_2l1, toado_2l1, LA_TC(), 0, 0.41421123542850447, goc_X, goc_Y)
                End If
                Ve_Thep_Doc_Co_Cot1(tieude_2, toado1_2, tieude1_2, toado11_2, tieude_x_2, toado_x_2, tieude1_x_2, toado11_x_2, tieude_x1_2, toado1_x_2, tieude_2l1_2, toado_2l1_2, LA_TC(), 0, -0.41421123542850447, goc_X, goc_Y)

                'Thep doc khong co cot
                Dim SL_C3x As Integer = CInt((X2 - 100) / ((sl_cx3 + sl_cy3) / 2 - 1))
                ' With no left overhang, the array is laid from the right-face anchors with a
                ' negated spacing and factor.
                If (X1 = 0) Then
                    Ve_Thep_Doc_Co_Cot_AR11(tieude_2, toado1, tieude1_2, toado11, tieude_x_2, toado_x, tieude1_x_2, toado11_x, tieude_x1_2, toado_2l, tieude_2l1_2, toado_3l1, LA_TC(), 0, -0.41421123542850447, (sl_cx3 + sl_cy3) / 2 - 1, -SL_C3x, goc_X, goc_Y)
                Else
                    Ve_Thep_Doc_Co_Cot_AR11(tieude, toado1, tieude1, toado11, tieude_x, toado_x, tieude1_x, toado11_x, tieude_x1, toado_2l, tieude_2l1, toado_3l1, LA_TC(), 0, 0.41421123542850447, (sl_cx3 + sl_cy3) / 2 - 1, SL_C3x, goc_X, goc_Y)
                End If


                'Theo phuong X
                Dim tieude_3 As Decimal = toadocx23 - 210, toado1_3 As Decimal = toadoCTy + 90
                Dim tieude1_3 As Decimal = toadocx23 - 250, toado11_3 As Decimal = toadoCTy + 60
                Dim tieude_x_3 As Decimal = toadocx23, toado_x_3 As Decimal = toadoCTy + 60
                Dim tieude1_x_3 As Decimal = toadocx23 + 50, toado11_x_3 As Decimal = toadoCTy + 110
                Dim tieude_x1_3 As Decimal = toadocx23 + 50, toado1_x_3 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx5, toado_2l_3 As Decimal = toadocy15 + 2 * Neo_thep_MD() * dk_cx5
                Dim tieude_2l1_3 As Decimal = toadocx23 + 50 + 45, toado_2l1_3 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx5 - 50, toado_3l1_3 As Decimal = toadocy15 + 2 * Neo_thep_MD() * dk_cx5 - 50

                Dim tieude_4 As Decimal = toadocx4 + 210, toado1_4 As Decimal = toadoCTy + 90
                Dim tieude1_4 As Decimal = toadocx4 + 250, toado11_4 As Decimal = toadoCTy + 60
                Dim tieude_x_4 As Decimal = toadocx4, toado_x_4 As Decimal = toadoCTy + 60
                Dim tieude1_x_4 As Decimal = toadocx4 - 50, toado11_x_4 As Decimal = toadoCTy + 110
                Dim tieude_x1_4 As Decimal = toadocx4 - 50, toado1_x_4 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx5
                Dim tieude_2l1_4 As Decimal = toadocx4 - 50 - 45, toado_2l1_4 As Decimal = toadocy15 + Neo_thep_MD() * dk_cx5 - 50

                Ve_Thep_Doc_Co_Cot1(tieude_3, toado1_3, tieude1_3, toado11_3, tieude_x_3, toado_x_3, tieude1_x_3, toado11_x_3, tieude_x1_3, toado1_x_3, tieude_2l1_3, toado_2l1_3, LA_TC(), 0, 0.41421123542850447, goc_X, goc_Y)
                ' With no right overhang, the right-face bar is the left-face bar shifted X4 − 100
                ' to the right, keeping the positive factor.
                If (X5 = 0) Then
                    Ve_Thep_Doc_Co_Cot1(tieude_3 + X4 - 100, toado1_3, tieude1_3 + X4 - 100, toado11_3, tieude_x_3 + X4 - 100, toado_x_3, tieude1_x_3 + X4 - 100, toado11_x_3, tieude_x1_3 + X4 - 100, toado1_x_3, tieude_2l1_3 + X4 - 100, toado_2l1_3, LA_TC(), 0, 0.41421123542850447, goc_X, goc_Y)
                Else
                    Ve_Thep_Doc_Co_Cot1(tieude_4, toado1_4, tieude1_4, toado11_4, tieude_x_4, toado_x_4, tieude1_x_4, toado11_x_4, tieude_x1_4, toado1_x_4, tieude_2l1_4, toado_2l1_4, LA_TC(), 0, -0.41421123542850447, goc_X, goc_Y)
                End If
                ' Same spacing rule as SL_C3x, using X4 and the _5 counts.
                Dim SL_C5x As Integer = CInt((X4 - 100) / ((sl_cx5 + sl_cy5) / 2 - 1))
                'Thep doc khong co cot
                Ve_Thep_Doc_Co_Cot_AR11(tieude_3, toado1_3, tieude1_3, toado11_3, tieude_x_3, toado_x_3, tieude1_x_3, toado11_x_3, tieude_x1_3, toado_2l_3, tieude_2l1_3, toado_3l1_3, LA_TC(), 0, 0.41421123542850447, (sl_cx5 + sl_cy5) / 2 - 1, SL_C5x, goc_X, goc_Y)


                ' Number of a4 steps over the full section height plus Neo_thep_MD() × dk_cy3,
                ' converted to Integer on assignment. A height of 1600 with a4 = 200 gives 8.
                Dim khoangcach1x As Integer = (Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cy3) / a4
                Call Ve_Line_Ar(goc_X + tieude1_x, goc_Y + toado11_x, goc_X + tieude1_x_2, goc_Y + toado11_x_2, LA_TD(), 0, 0, (khoangcach1x), a4)

                'THEM DDONG A
                For i1 As Integer = 0 To (Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cy3) Step a4


                    AddLeader(toadocx22 - 120, 110 + i1, toadocx22 - 120, toadocy22 + 190, toadocx22 + 300, toadocy22 + 190, LA_DIM(), goc_X, goc_Y)
                Next
                ' KyHieuR puts label 4 on the same leader path. KyHieuL and the extra leader tie
                ' label 3 to both faces of the left column, 350 above point 19.
                KyHieuR(toadocx22 - 120, 110, toadocx22 - 120, toadocy22 + 190, toadocx22 + 300, toadocy22 + 190, LA_DIM(), caochu_MD(), A2_T4_1, "4", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)
                KyHieuL(toadocx19 + 50, toadocy19 + 350, toadocx19 + 50, toadocy19 + 350, toadocx19 - 300, toadocy19 + 350, LA_DIM(), caochu_MD(), A2_T2_1, "3", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)
                AddLeader(toadocx22 - 50, toadocy19 + 350, toadocx19 + 50, toadocy19 + 350, toadocx19 - 300, toadocy19 + 350, LA_DIM(), goc_X, goc_Y)


                ' Repeats the leader fan for the right column, using a6, dk_cy5 and point 4, with
                ' labels 6 and 5.
                Dim khoangcach2x As Integer = (Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cy5) / a6
                Call Ve_Line_Ar(goc_X + tieude1_x_3, goc_Y + toado11_x_3, goc_X + tieude1_x_4, goc_Y + toado11_x_4, LA_TD(), 0, 0, (khoangcach2x), a6)

                For i2 As Integer = 0 To (Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cy5) Step a6


                    AddLeader(toadocx4 - 120, 110 + i2, toadocx4 - 120, toadocy4 + 190, toadocx4 + 300, toadocy4 + 190, LA_DIM(), goc_X, goc_Y)

                Next
                KyHieuR(toadocx4 - 120, 110, toadocx4 - 120, toadocy4 + 190, toadocx4 + 300, toadocy4 + 190, LA_DIM(), caochu_MD(), A2_T8_1, "6", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)
                KyHieuL(toadocx23 + 50, toadocy19 + 350, toadocx23 + 50, toadocy19 + 350, toadocx23 - 300, toadocy19 + 350, LA_DIM(), caochu_MD(), A2_T6_1, "5", caochu_MD(), 0.7, LA_TEXT(), goc_X, goc_Y)
                AddLeader(toadocx4 - 50, toadocy19 + 350, toadocx23 + 50, toadocy19 + 350, toadocx23 - 300, toadocy19 + 350, LA_DIM(), goc_X, goc_Y)

                'Am duong
                Call Insert_Block1(ChieuDaiBlock, Hdm + Hcm + Hcom + Hg, "CAODO_SXC", goc_X, goc_Y)
                Call AddTextSXC(ChieuDaiBlock + 107, Hdm + Hcm + Hcom + Hg + (62), "%%p0.00", caochu_MD(), LA_TEXT(), 0.7, 0, goc_X, goc_Y, False)
                '
                Call Insert_Block1(ChieuDaiBlock, 0, "CAODO_SXC", goc_X, goc_Y)
                ' The base label is the negated total height divided by 1000; a height of 1200
                ' gives "-1.2".
                Call AddTextSXC(ChieuDaiBlock + 107, (62), "" & "-" & (Hdm + Hcm + Hcom + Hg) / 1000, caochu_MD(), LA_TEXT(), 0.7, 0, goc_X, goc_Y, False)

                'VE MC A-A
                Call AddTextSXC(980, -900, "%%UMẶT CẮT A-A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, goc_X, goc_Y, False)

                '_________ CHÈN KHUNG ______

                A1B2C3()


                ' Schedule origin, 1500 to the right of the footing's right end and 450 above the
                ' section base. Every table entity below is placed relative to it.
                Dim maxCCR As Decimal = (goc_X + ChieuDaiBlock + 1500), minCCR As Decimal = (goc_Y + 450)
                Call Insert_Block1(-150, -150 + 590, "TIEUDE.BTKD", maxCCR, minCCR)
                'TAO BIEN
                Dim n As Decimal = 6

                'Tạo các đường dọc
                Addline1(-150, 90, -150, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0, 90, 0, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 100, 90, 0 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 605 + 100, 90, 0 + 605 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 730 + 100, 90, 0 + 730 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 725 + 225 + 100, 90, 0 + 725 + 225 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 725 + 225 + 125 + 100, 90, 0 + 725 + 225 + 125 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 725 + 225 + 125 + 125 + 100, 90, 0 + 725 + 225 + 125 + 125 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 725 + 225 + 345 + 125 + 100, 90, 0 + 725 + 225 + 345 + 125 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)
                Addline1(0 + 725 + 225 + 345 + 125 + 220 + 100, 90, 0 + 725 + 225 + 345 + 125 + 220 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)

                'TẠO TUNG HÀNG
                For j2 As Decimal = 0 To (n - 2)

                    Addline1(0, -90 * j2, 0 + 100, -90 * j2, LA_BT(), maxCCR, minCCR, Nothing)
                    Addline1(0 + 605 + 100, -90 * j2, 0 + 725 + 225 + 345 + 125 + 220 + 100, -90 * j2, LA_BT(), maxCCR, minCCR, Nothing)
                Next j2
                ' The bottom rule at −450 spans the full table width, including the side column.
                Addline1(-150, -90 * (n - 1), 0 + 725 + 225 + 345 + 125 + 220 + 100, -90 * (n - 1), LA_BT(), maxCCR, minCCR, Nothing)

                ' gt1 multiplies length × diameter² in each weight row below.
                Dim gt1 As Decimal = 0.00000616537558266997D
                Dim SL_MONG As Decimal = CDec(txt_sl_mong.Text)
                ' The side column holds this caption rotated 90°, showing the footing count from
                ' txt_sl_mong.
                Call AddTextSXC(-60, (-230 + 20), "MÓNG ĐÔI (SL: " & SL_MONG & ")", 25, LA_TEXT(), 0.7, 90, maxCCR, minCCR, False)

                'Liet ke tong thep
                Dim c As Decimal = (X1 + X2 + X3 + X4 + X5 - 2 * a2)
                Dim d As Decimal = FaX1

                Dim r As Decimal = c
                ' Math.Round rounds halves to even: a total Y of 1100 with a_X1 = 200 gives 6.5,
                ' which rounds to 6.
                Dim svr_tp2 As Decimal = Math.Round(((Y1 + Y2 + Y3) / a_X1) + 1, 0)
                Call mdl_ve.Add_TK_Type1_Ex_MD(maxCCR, minCCR, 1, r, d, svr_tp2, SL_MONG)

                'Ban 2
                Dim kldan2 As Decimal = (Y1 + Y2 + Y3 - 2 * a2)
                Dim ttkldan2 As Decimal = FaY2
                Dim r1 As Decimal = kldan2
                Dim svr_tp11 As Decimal = Math.Round(((X1 + X2 + X3 + X4 + X5) / a_y2) + 1, 0)
                Call mdl_ve.Add_TK_Type1_Ex_MD(maxCCR, minCCR - 90, 2, r1, ttkldan2, svr_tp11, SL_MONG)

                'Thep chan cot than duoi ban 2
                Dim kc_dau_ct As Decimal = Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cx3 - a2
                Dim dk_ct3 As Decimal = dk_cx3
                Dim kc_chan_ct As Decimal = kc_dau_ct + thep_chan_Cot_MD()
                Dim sl_chan_cot_thannx As Decimal = (sl_cx3 + sl_cy3)
                Dim kl_sb_chan_cot_thannx As Decimal = sl_chan_cot_thannx * SL_MONG
                Call mdl_ve.Add_TK_Type5_Ex_MD(maxCCR, minCCR - 90 * 2, 3, thep_chan_Cot_MD(), kc_dau_ct, dk_ct3, sl_chan_cot_thannx, SL_MONG)

                'Thep giang tay
                Dim c1 As Decimal = ((X2 - 2 * a2))
                Dim c2 As Decimal = (Y2 - 2 * a2)
                Dim d1 As Decimal = 60
                Dim e1 As Decimal = dk_cy3
                Dim kl_1thep_giangtay As Decimal = (c1 + c2) * 2 + (d1 * 2)
                ' Count is (height − a2 − 100)/a4, rounded half-to-even, plus one.
                Dim sl_thep_giangtay As Decimal = Math.Round((Hdm + Hcm + Hcom + Hg - a2 - 100) / (a4), 0) + 1
                Dim tong_kl_thep_giangtay As Decimal = sl_thep_giangtay * SL_MONG

                Call mdl_ve.Add_TK_Type13_Ex_MD(maxCCR, minCCR - 90 * 3, 4, c1, c2, d1, e1, sl_thep_giangtay, SL_MONG)

                '_____________ bản 3 chân cột
                Dim kc_dau_ct_3 As Decimal = Hdm + Hcm + Hcom + Hg + Neo_thep_MD() * dk_cx5 - a2
                Dim dk_ct5 As Decimal = dk_cx5
                Dim kc_chan_ct_3 As Decimal = kc_dau_ct_3 + thep_chan_Cot_MD()
                Dim sl_chan_cot_thannx_3 As Decimal = (sl_cx5 + sl_cy5)
                Dim kl_sb_chan_cot_thannx_3 As Decimal = sl_chan_cot_thannx_3 * SL_MONG
                Call mdl_ve.Add_TK_Type5_Ex_MD(maxCCR, minCCR - 90 * 4, 5, thep_chan_Cot_MD(), kc_dau_ct_3, dk_ct5, sl_chan_cot_thannx_3, SL_MONG)

                'Thep giang tay

                Dim c5 As Decimal = ((X4 - 2 * a2))
                Dim c6 As Decimal = (Y2 - 2 * a2)
                Dim d5 As Decimal = 60
                Dim e5 As Decimal = dk_cy5
                Dim kl_1thep_giangtay_5 As Decimal = (c5 + c6) * 2 + (d5 * 2)
                Dim sl_thep_giangtay_5 As Decimal = Math.Round((Hdm + Hcm + Hcom + Hg - a2 - 100) / (a6), 0) + 1
                Dim tong_kl_thep_giangtay_5 As Decimal = sl_thep_giangtay_5 * SL_MONG

                Call mdl_ve.Add_TK_Type13_Ex_MD(maxCCR, minCCR - 90 * 5, 6, c5, c6, d5, e5, sl_thep_giangtay_5, SL_MONG)
                'duong bien
                Dim am_duong As Double = pt.X + ChieuDaiBlock + 1500
                hinh_vuong(KCXTRAI_1, KCXTRAI1_1, KCYTRAI_2, KCYTRAI1_2, LA_KHAC(), 0, am_duong, pt.Y)
                hinh_vuong(X_ex_t, Y_ey_t, X_ex, Y_ey, LA_KHAC(), 0, am_duong, pt.Y)
                hinh_vuong(KTCTFTRAI_1, KTCTFTRAI1_1, KTCTFTRAI_3, KTCTFTRAI1_3, LA_BT(), 0, am_duong, pt.Y)
                hinh_vuong(KTCTGTRAI_5, KTCTGTRAI1_5, KTCTGTRAI_7, KTCTGTRAI1_7, LA_BT(), 0, am_duong, pt.Y)

                'GIOI HAN VUNG DAT
                Addline1(CTRAI1_1, CTRAI2_1, X_ex_t, Y_ey_t, LA_KHAC(), am_duong, pt.Y, Nothing)
                Addline1(BTABTTRAI2_2, BTABTTRAI3_2, X_ex1, Y_ey1, LA_KHAC(), am_duong, pt.Y, Nothing)
                Addline1(BTABTTRAI_1, BTABTTRAI1_1, X_ex_p, Y_ey_p, LA_KHAC(), am_duong, pt.Y, Nothing)
                Addline1(BTABTTRAI_2, BTABTTRAI1_2, X_ex, Y_ey, LA_KHAC(), am_duong, pt.Y, Nothing)

                'BẢN KÊ TỔNG THÉP
                Dim hh_TKT As New Polyline
                If hh_TKT Is Nothing Then Exit Sub
                Dim dbb As Database = HostApplicationServices.WorkingDatabase
                Using trans As Transaction = dbb.TransactionManager.StartTransaction()
                    Dim btr As BlockTableRecord = TryCast(trans.GetObject(dbb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' Vertices run counterclockwise from the copy's lower-left corner: (0,0),
                    ' (total X,0), (total X,total Y), (0,total Y), each shifted by am_duong and
                    ' pt.Y.
                    hh_TKT.AddVertexAt(0, New Point2d(CTRAI1_1 + am_duong, CTRAI2_1 + pt.Y), 0, 0, 0)
                    hh_TKT.AddVertexAt(1, New Point2d(BTABTTRAI_1 + am_duong, BTABTTRAI1_1 + pt.Y), 0, 0, 0)
                    hh_TKT.AddVertexAt(2, New Point2d(BTABTTRAI_2 + am_duong, BTABTTRAI1_2 + pt.Y), 0, 0, 0)
                    hh_TKT.AddVertexAt(3, New Point2d(BTABTTRAI2_2 + am_duong, BTABTTRAI3_2 + pt.Y), 0, 0, 0)
                    hh_TKT.Closed = True
                    btr.AppendEntity(hh_TKT)
                    trans.AddNewlyCreatedDBObject(hh_TKT, True)

                    ' Combined column length along X and the shared column width along Y, both
                    ' stored in the xdata.
                    Dim KLabctren_XT As Double = X2 + X4, KLabctren_YT As Double = Y2

                    'Tinh KL
                    '1
                    Dim svr_tp11_kl As Decimal = svr_tp2 * 1
                    Dim r1_kl As Decimal = r * svr_tp11_kl
                    ' Each row weight is length × count × gt1 × diameter², rounded to two places.
                    ' SL_MONG is not applied, so the weights are for one footing.
                    Dim kl_1 As Decimal = Math.Round(r1_kl * gt1 * d ^ 2, 2)

                    '2
                    Dim theothanh_kl_2 As Decimal = svr_tp11 * 1
                    Dim sl_kl_2 As Decimal = r1 * theothanh_kl_2
                    Dim kl_2 As Decimal = Math.Round(sl_kl_2 * gt1 * ttkldan2 ^ 2, 2)
                    '3
                    Dim sl_kl_3 As Decimal = sl_chan_cot_thannx * 1
                    Dim c_kl_3 As Decimal = kc_chan_ct * sl_kl_3
                    ' Row 3 uses kc_chan_ct, which already includes thep_chan_Cot_MD(), as its bar
                    ' length.
                    Dim kl_3 As Decimal = Math.Round(c_kl_3 * gt1 * dk_ct3 ^ 2, 2)
                    '4
                    Dim sl_kl_4 As Decimal = sl_thep_giangtay * 1
                    Dim c_kl_4 As Decimal = kl_1thep_giangtay * sl_kl_4
                    Dim kl_4 As Decimal = Math.Round(c_kl_4 * gt1 * e1 ^ 2, 2)

                    '5
                    Dim sl_kl_5 As Decimal = sl_chan_cot_thannx_3 * 1
                    Dim c_kl_5 As Decimal = kc_chan_ct_3 * sl_kl_5
                    Dim kl_5 As Decimal = Math.Round(c_kl_5 * gt1 * dk_ct5 ^ 2, 2)

                    '6
                    Dim r1_kl_6 As Decimal = sl_thep_giangtay_5 * 1
                    Dim sl_kl_6 As Decimal = kl_1thep_giangtay_5 * r1_kl_6
                    Dim kl_6 As Decimal = Math.Round(sl_kl_6 * gt1 * e5 ^ 2, 2)

                    ' Sum of the six rounded row weights.
                    Dim tong_KL_thep As Double = kl_1 + kl_2 + kl_3 + kl_4 + kl_5 + kl_6

                    ' Stores btl, the total length and width, Hdm, Hcm, Hcom, the column sizes and
                    ' the steel total on the outline, under APP_XDATA_MONG_DON_MB.
                    AddXdata(hh_TKT, APP_XDATA_MONG_DON_MB, btl, ChieuDaiBlock, ChieuDaiBlock1, Hdm, Hcm, Hcom, KLabctren_XT, KLabctren_YT, tong_KL_thep)
                    trans.Commit()
                End Using

                ' tr commits only after the second transaction has committed; everything added
                ' through tr becomes permanent here.
                tr.Commit()
            End Using
        End Using
    End Sub
End Class
