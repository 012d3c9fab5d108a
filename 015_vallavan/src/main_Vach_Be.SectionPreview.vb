' Draws a scaled 2D preview of a wall cross-section into a PictureBox bitmap from the form's
' text-box values, tracks the mouse over Picture_2 with a crosshair, and registers an AutoCAD
' command that opens the form. newbitmap11 replaces the shared Graphics field g with one bound to
' a fresh bitmap. It then builds a closed outline of corner points in model units, maps them to
' pixels, draws them, and only then swaps the bitmap into the PictureBox. Drawdashdotline draws
' through that same g, so it depends on newbitmap11 having run first. The mouse handlers share
' lastMousePosition: MouseMove stores it and invalidates, and the Paint handler draws the
' crosshair from it.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the section preview for pic1. A failed Decimal conversion or drawing error is
    ''' swallowed by the Catch, so pic1 keeps its previous image while g already targets the unshown
    ''' new bitmap. A zero width or height makes the Bitmap constructor throw before g is touched.
    ''' </summary>
    Sub newbitmap11(pic1 As PictureBox)
        Try
            Dim output As New Bitmap(
            pic1.Width,
            pic1.Height)
            ' The previous Graphics is disposed before it is replaced, so g holds one live
            ' Graphics bound to the newest bitmap.
            If g IsNot Nothing Then g.Dispose()
            g = Graphics.FromImage(output)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            '=================================================
            Dim Ten_Vach_he As String = txt_Ten_V.Text
            ' Val reads the leading numeric part of the text and returns 0 for empty or
            ' non-numeric text, so these reads do not throw; for example "250mm" gives 250 and ""
            ' gives 0.
            Dim L_Vach_he As Decimal = Val(txt_L_V.Text)
            Dim So_luong_V As Decimal = Val(txt_SL_V.Text)
            Dim Cach_de_ngoai As Decimal = Val(txt_CDN_V.Text)
            Dim Cach_De_Dan As Decimal = Val(txt_CDD_V.Text)
            Dim H_NAP As Decimal = Val(txt_H_NAP_V.Text)
            Dim H_DAY As Decimal = Val(txt_H_DAY_V.Text)
            Dim B_THANH As Decimal = Val(txt_B_THANH_V.Text)
            Dim V_NAP_TRONG As Decimal = Val(txt_V_NAP_TRONG.Text)
            Dim V_NAP_NGOAI As Decimal = Val(txt_V_NAP_NGOAI.Text)
            Dim Mach_Ngung_tren As Decimal = Val(txt_Mach_Ngung_tren.Text)
            Dim V_DAY_TRONG As Decimal = Val(txt_V_DAY_TRONG.Text)
            Dim V_DAY_NGOAI As Decimal = Val(txt_V_DAY_NGOAI.Text)
            Dim TAI_DAY As Decimal = Val(txt_TAI_DAY.Text)
            Dim Mach_ngung_duoi As Decimal = Val(txt_Mach_Ngung_duoi.Text)
            '=================================================
            'Norlazo ve
            Dim Norlazo_Ve As Decimal = txt_Norlazo_Ve_V.Text
            'Ty le hinh
            Dim Ty_Le_Hinh As Decimal = txt_TY_LE_HINH.Text
            'Vi tri cot
            Dim vi_tri_cot_FA1_V As Decimal = cob_FA1_V.Text
            ' Unlike the Val reads, these direct Text-to-Decimal conversions (and the three above)
            ' throw on empty or non-numeric text, which sends control to the Catch and leaves the
            ' preview unchanged.
            Dim vi_tri_cot_FA1_V_a As Decimal = cob_FA1_V_a.Text
            Dim vi_tri_cot_FA2_V As Decimal = cob_FA2_V.Text
            Dim vi_tri_cot_FA2_V_a As Decimal = cob_FA2_V_a.Text
            Dim vi_tri_cot_FA3_V As Decimal = cob_FA3_V.Text
            Dim vi_tri_cot_FA4_V_a As Decimal = cob_FA4_V_a.Text
            ' Left2 is the fixed horizontal distance, in model units, from the left end of the
            ' outline to the wall face in the "Vách giữa" layout, and from the wall's right face
            ' to the right end in the other layout. Shift_x and Shift_y are margins added to every
            ' coordinate before scaling.
            Dim Left2 As Decimal = 700
            Dim Shift_x As Integer = 30
            Dim Shift_y As Integer = 30
            '=================================================
            '  CHIEU RONG &CAO 
            Dim CHIEU_RONG_V As Decimal = 2 * Left2 + B_THANH
            ' Example: H_NAP 500, H_DAY 400 and Cach_De_Dan 1200 give 500 + 400
            ' + 1200 = 2100.
            Dim CHIEU_CAO_V As Decimal = H_NAP + H_DAY + Cach_De_Dan
            '=================================================

            Dim x_scale As Decimal = (pic1.Width - Shift_x) / (CHIEU_RONG_V + Shift_x) * 1
            ' Both scales map model units to pixels so that the full width or height lands Shift
            ' pixels short of the picture's edge. Example: pic1 430 px wide and B_THANH 200 give a
            ' width of 1600 and x_scale 400 / 1630 ≈ 0.245, so x = 1600 maps to (30 + 1600) ×
            ' 0.245 ≈ 400 px and x = 0 to about 7 px. X and Y are scaled separately, so the
            ' drawing stretches to fill the box.
            Dim y_scale As Decimal = (pic1.Height - Shift_y) / (CHIEU_CAO_V + Shift_y) * 1
            ' The exact string "Vách giữa" selects a 16-point outline: a web of width B_THANH with
            ' top and bottom bands reaching Left2 to both sides. Any other text, including empty,
            ' selects the 13-point outline below.
            If cob_LOAI_VACH.Text = "Vách giữa" Then

                '' BEO 1 _V
                Dim BEO1_V_TAI_DAY_X As Decimal = 0
                ' Screen y grows downward, so y = 0 is the top of the drawing and H_NAP +
                ' Cach_De_Dan + H_DAY is the bottom.
                Dim BEO1_V_TAI_DAY_Y As Decimal = 0

                ' The right end sits at 2 × Left2 + B_THANH, the same width used for x_scale, so
                ' this layout spans the full scaled width.
                Dim BEO1_V_TRAI_X As Decimal = 2 * Left2 + B_THANH
                Dim BEO1_V_TRAI_Y As Decimal = 0
                Dim BEO1_V_PHAI_X As Decimal = BEO1_V_TRAI_X
                Dim BEO1_V_PHAI_Y As Decimal = H_NAP
                '' Vi tri cot 
                Dim BEO1_ViTriCot_X As Decimal = Left2 + B_THANH + V_NAP_TRONG
                Dim BEO1_ViTriCot_Y As Decimal = BEO1_V_PHAI_Y
                '' Beo day 
                Dim BEO1_DAY_X_TRONG As Decimal = Left2 + B_THANH
                ' Points 3 and 4 form the inner upper chamfer, each V_NAP_TRONG from the corner
                ' (Left2 + B_THANH, H_NAP), one along the top band and one down the web face; with
                ' V_NAP_TRONG 0 they coincide and the chamfer vanishes.
                Dim BEO1_DAY_Y_TRONG As Decimal = H_NAP + V_NAP_TRONG
                Dim BEO1_DAY_X_NOI_SAU_COT As Decimal = BEO1_DAY_X_TRONG
                ' This reduces to H_NAP + Cach_De_Dan - V_DAY_TRONG; for example H_NAP 500,
                ' Cach_De_Dan 1200 and V_DAY_TRONG 100 give y = 1600, 100 above the bottom band at
                ' 1700, forming the inner lower chamfer with point 6.
                Dim BEO1_DAY_Y_NOI_SAU_COT As Decimal = H_NAP + V_NAP_TRONG + (Cach_De_Dan - V_DAY_TRONG - V_NAP_TRONG)
                Dim BEO1_DAY_X_PHAI As Decimal = Left2 + B_THANH + V_DAY_TRONG
                Dim BEO1_DAY_Y_PHAI As Decimal = H_NAP + Cach_De_Dan
                Dim BEO1_DAY_X_GIUA As Decimal = BEO1_V_TRAI_X
                Dim BEO1_DAY_Y_GIUA As Decimal = BEO1_DAY_Y_PHAI

                ' Beo nap 
                Dim BEO1_NAP_X_TRAI As Decimal = BEO1_V_TRAI_X
                ' The bottom edge at H_DAY + Cach_De_Dan + H_NAP equals CHIEU_CAO_V, so it lands
                ' at the scaled height.
                Dim BEO1_NAP_Y_TRAI As Decimal = H_DAY + Cach_De_Dan + H_NAP
                Dim BEO1_NAP_X_PHAI As Decimal = BEO1_V_TAI_DAY_X
                Dim BEO1_NAP_Y_PHAI As Decimal = BEO1_NAP_Y_TRAI
                ' TAI_DAY ngung lien tuc 
                Dim TAI_DAY_VI_TRI_X As Decimal = BEO1_NAP_X_PHAI
                Dim TAI_DAY_VI_TRI_Y As Decimal = BEO1_DAY_Y_GIUA
                ' Mach ngung_duoi
                Dim MACH_NGUNG_DUOI_X As Decimal = Left2 - V_DAY_NGOAI
                ' Points 11 and 12 form the outer lower chamfer on the web's left face at x =
                ' Left2, each V_DAY_NGOAI from the corner (Left2, H_NAP + Cach_De_Dan).
                Dim MACH_NGUNG_DUOI_Y As Decimal = TAI_DAY_VI_TRI_Y
                Dim MACH_NGUNG_TREN_X As Decimal = Left2
                Dim MACH_NGUNG_TREN_Y As Decimal = H_NAP + Cach_De_Dan - V_DAY_NGOAI

                ' Beo nap 
                Dim BEO2_V_GIUA_NAP_X As Decimal = Left2
                ' Points 13 and 14 form the outer upper chamfer, each V_NAP_NGOAI from the corner
                ' (Left2, H_NAP).
                Dim BEO2_V_GIUA_NAP_Y As Decimal = H_NAP + V_NAP_NGOAI
                Dim BEO2_V_PHAI_1_X As Decimal = Left2 - V_NAP_NGOAI
                Dim BEO2_V_PHAI_1_Y As Decimal = BEO1_ViTriCot_Y
                Dim TAI_DAY_Y0_X As Decimal = BEO1_V_TAI_DAY_X
                Dim TAI_DAY_Y0_Y As Decimal = BEO1_V_PHAI_Y


                ' The points run clockwise on screen from the top-left corner, so each consecutive
                ' pair is one edge and the last edge returns to point 0.
                Dim pts(15) As Point

                ' Shift is added in model units before multiplying, and the Decimal result is
                ' rounded to the nearest Integer, ties to even, when passed to Point.
                pts(0) = New Point((Shift_x + BEO1_V_TAI_DAY_X) * x_scale, (Shift_y + BEO1_V_TAI_DAY_Y) * y_scale)
                pts(1) = New Point((Shift_x + BEO1_V_TRAI_X) * x_scale, (Shift_y + BEO1_V_TRAI_Y) * y_scale)
                pts(2) = New Point((Shift_x + BEO1_V_PHAI_X) * x_scale, (Shift_y + BEO1_V_PHAI_Y) * y_scale)
                '' VI TRI COT 
                pts(3) = New Point((Shift_x + BEO1_ViTriCot_X) * x_scale, (Shift_y + BEO1_ViTriCot_Y) * y_scale)

                pts(4) = New Point((Shift_x + BEO1_DAY_X_TRONG) * x_scale, (Shift_y + BEO1_DAY_Y_TRONG) * y_scale)
                pts(5) = New Point((Shift_x + BEO1_DAY_X_NOI_SAU_COT) * x_scale, (Shift_y + BEO1_DAY_Y_NOI_SAU_COT) * y_scale)
                pts(6) = New Point((Shift_x + BEO1_DAY_X_PHAI) * x_scale, (Shift_y + BEO1_DAY_Y_PHAI) * y_scale)
                pts(7) = New Point((Shift_x + BEO1_DAY_X_GIUA) * x_scale, (Shift_y + BEO1_DAY_Y_GIUA) * y_scale)
                '' Beo nap 
                pts(8) = New Point((Shift_x + BEO1_NAP_X_TRAI) * x_scale, (Shift_y + BEO1_NAP_Y_TRAI) * y_scale)
                pts(9) = New Point((Shift_x + BEO1_NAP_X_PHAI) * x_scale, (Shift_y + BEO1_NAP_Y_PHAI) * y_scale)

                pts(10) = New Point((Shift_x + TAI_DAY_VI_TRI_X) * x_scale, (Shift_y + TAI_DAY_VI_TRI_Y) * y_scale)

                '' TAI_DAY, MACH NGUNG 
                pts(11) = New Point((Shift_x + MACH_NGUNG_DUOI_X) * x_scale, (Shift_y + MACH_NGUNG_DUOI_Y) * y_scale)
                pts(12) = New Point((Shift_x + MACH_NGUNG_TREN_X) * x_scale, (Shift_y + MACH_NGUNG_TREN_Y) * y_scale)
                pts(13) = New Point((Shift_x + BEO2_V_GIUA_NAP_X) * x_scale, (Shift_y + BEO2_V_GIUA_NAP_Y) * y_scale)
                pts(14) = New Point((Shift_x + BEO2_V_PHAI_1_X) * x_scale, (Shift_y + BEO2_V_PHAI_1_Y) * y_scale)
                pts(15) = New Point((Shift_x + TAI_DAY_Y0_X) * x_scale, (Shift_y + TAI_DAY_Y0_Y) * y_scale)

                Dim mau_Vach As Color = Color.Orange
                Dim mau_Dien As Color = Color.Silver
                ' The thick orange pen draws the section's edges and the thin silver pen draws the
                ' four vertical band ends at x = 0 and at the right end (edges 1–2, 7–8, 9–10 and
                ' 15–0). Using disposes both pens.
                Using pen_Vach As New Pen(mau_Vach, 5), pen_Dien As New Pen(mau_Dien, 2)
                    g.DrawLine(pen_Vach, pts(0), pts(1))  ' Pen VACH 
                    g.DrawLine(pen_Dien, pts(1), pts(2))  ' Pen DIEN
                    g.DrawLine(pen_Vach, pts(2), pts(3))  ' Pen VACH 
                    g.DrawLine(pen_Vach, pts(3), pts(4))
                    g.DrawLine(pen_Vach, pts(4), pts(5))
                    g.DrawLine(pen_Vach, pts(5), pts(6))  ' Pen vach 
                    g.DrawLine(pen_Vach, pts(6), pts(7))  ' Pen vach 
                    g.DrawLine(pen_Dien, pts(7), pts(8))  ' Pen Dien 
                    g.DrawLine(pen_Vach, pts(8), pts(9))  ' Pen vach 
                    g.DrawLine(pen_Dien, pts(9), pts(10))   ' pen dien 
                    g.DrawLine(pen_Vach, pts(10), pts(11))  ' pen vach 
                    g.DrawLine(pen_Vach, pts(11), pts(12))  ' pen vach 
                    g.DrawLine(pen_Vach, pts(12), pts(13))
                    g.DrawLine(pen_Vach, pts(13), pts(14))
                    g.DrawLine(pen_Vach, pts(14), pts(15))
                    g.DrawLine(pen_Dien, pts(15), pts(0))
                End Using
                ' When ticked, each chamfer edge is redrawn in green, width 3, over the orange
                ' one; a chamfer size of 0 skips its line because its two points coincide.
                If chb_THEP_VAT_GOC.Checked = True Then
                    Dim myPen5 As Pen = New Pen(Color.FromArgb(80, 220, 160), 3)
                    If V_NAP_TRONG > 0 Then
                        g.DrawLine(myPen5, pts(3), pts(4))
                    End If
                    ' THEP GOC 2 ben cua nap 1
                    If V_DAY_TRONG > 0 Then
                        g.DrawLine(myPen5, pts(5), pts(6))
                    End If
                    ' THEP GOC 2 ben cua nap 2
                    If V_NAP_NGOAI > 0 Then
                        g.DrawLine(myPen5, pts(13), pts(14))
                    End If
                    If V_DAY_NGOAI > 0 Then
                        g.DrawLine(myPen5, pts(11), pts(12))
                    End If
                    myPen5.Dispose()
                End If
            Else
                ' Second layout: a web between x = TAI_DAY and TAI_DAY + B_THANH whose left face
                ' reaches y = 0, a top band only on its right side extending Left2 beyond it, and
                ' a bottom band from x = 0 to the same right end.
                Dim Tai_Day_dau_X As Decimal = 0
                Dim Tai_Day_dau_Y As Decimal = H_NAP + Cach_De_Dan + H_DAY

                ' The right end is TAI_DAY + B_THANH + Left2 while x_scale uses 2 × Left2 +
                ' B_THANH, so it meets the scaled width exactly when TAI_DAY is 700; a larger
                ' TAI_DAY draws past the right margin.
                Dim BEO1_DAY_X As Decimal = TAI_DAY + B_THANH + Left2
                Dim BEO1_DAY_Y As Decimal = Tai_Day_dau_Y
                Dim BEO1_NAP_TRAI_X As Decimal = BEO1_DAY_X
                Dim BEO1_NAP_TRAI_Y As Decimal = H_NAP + Cach_De_Dan
                Dim BEO1_GIUA_NAP_TREN_X As Decimal = TAI_DAY + B_THANH + V_DAY_TRONG
                Dim BEO1_GIUA_NAP_TREN_Y As Decimal = BEO1_NAP_TRAI_Y

                Dim CACH_NAP_DOI_DL_X As Decimal = TAI_DAY + B_THANH
                ' Points 3 and 4 form the inner lower chamfer, each V_DAY_TRONG from (TAI_DAY +
                ' B_THANH, H_NAP + Cach_De_Dan); points 5 and 6 form the inner upper chamfer, each
                ' V_NAP_TRONG from (TAI_DAY + B_THANH, H_NAP).
                Dim CACH_NAP_DOI_DL_Y As Decimal = Cach_De_Dan - V_DAY_TRONG + H_NAP

                Dim MACH_NGUNG_TREN_DL_2_X As Decimal = CACH_NAP_DOI_DL_X
                Dim MACH_NGUNG_TREN_DL_2_Y As Decimal = V_NAP_TRONG + H_NAP

                Dim VI_TRI_COT_NAP_TREN_DL_1_X As Decimal = TAI_DAY + B_THANH + V_NAP_TRONG
                Dim VI_TRI_COT_NAP_TREN_DL_1_Y As Decimal = H_NAP

                Dim MACH_NGUNG_DUOI_TREN_DAY_2_X As Decimal = BEO1_DAY_X
                Dim MACH_NGUNG_DUOI_TREN_DAY_2_Y As Decimal = VI_TRI_COT_NAP_TREN_DL_1_Y

                Dim BEO_VITRI_COT_TREN_DAY_1_X As Decimal = MACH_NGUNG_DUOI_TREN_DAY_2_X
                Dim BEO_VITRI_COT_TREN_DAY_1_Y As Decimal = 0

                Dim THEP_GOC_NGUNG_DUOI_X As Decimal = TAI_DAY
                Dim THEP_GOC_NGUNG_DUOI_Y As Decimal = BEO_VITRI_COT_TREN_DAY_1_Y

                Dim TAI_DAY_TRENDAY_TAI_DAY_X As Decimal = TAI_DAY
                ' Points 10 and 11 form the outer lower chamfer at (TAI_DAY, H_NAP + Cach_De_Dan),
                ' between the web's left face and the bottom band's left part.
                Dim TAI_DAY_TRENDAY_TAI_DAY_Y As Decimal = Cach_De_Dan - V_DAY_NGOAI + H_NAP

                Dim BEO_VITRI_COT_TREN_DAY_TAI_DAY_1_X As Decimal = TAI_DAY - V_DAY_NGOAI
                Dim BEO_VITRI_COT_TREN_DAY_TAI_DAY_1_Y As Decimal = Cach_De_Dan + H_NAP

                Dim MACH_NGUNG_NAP_NGOAI_TREN_DAY_X As Decimal = 0
                Dim MACH_NGUNG_NAP_NGOAI_TREN_DAY_Y As Decimal = BEO_VITRI_COT_TREN_DAY_TAI_DAY_1_Y

                ' These 13 points run counterclockwise on screen from the bottom-left corner. The
                ' closing edge 12–0 at x = 0 uses the thick pen; only edges 1–2 and 7–8 at the
                ' right end use the thin one.
                Dim pts(12) As Point
                ' 1
                pts(0) = New Point((Shift_x + Tai_Day_dau_X) * x_scale, (Shift_y + Tai_Day_dau_Y) * y_scale)
                ' 2
                pts(1) = New Point((Shift_x + BEO1_DAY_X) * x_scale, (Shift_y + BEO1_DAY_Y) * y_scale)
                ' 3
                pts(2) = New Point((Shift_x + BEO1_NAP_TRAI_X) * x_scale, (Shift_y + BEO1_NAP_TRAI_Y) * y_scale)
                ' 4
                pts(3) = New Point((Shift_x + BEO1_GIUA_NAP_TREN_X) * x_scale, (Shift_y + BEO1_GIUA_NAP_TREN_Y) * y_scale)
                ' 5
                pts(4) = New Point((Shift_x + CACH_NAP_DOI_DL_X) * x_scale, (Shift_y + CACH_NAP_DOI_DL_Y) * y_scale)
                ' 6
                pts(5) = New Point((Shift_x + MACH_NGUNG_TREN_DL_2_X) * x_scale, (Shift_y + MACH_NGUNG_TREN_DL_2_Y) * y_scale)
                ' 7
                pts(6) = New Point((Shift_x + VI_TRI_COT_NAP_TREN_DL_1_X) * x_scale, (Shift_y + VI_TRI_COT_NAP_TREN_DL_1_Y) * y_scale)
                ' 8
                pts(7) = New Point((Shift_x + MACH_NGUNG_DUOI_TREN_DAY_2_X) * x_scale, (Shift_y + MACH_NGUNG_DUOI_TREN_DAY_2_Y) * y_scale)
                ' 9
                pts(8) = New Point((Shift_x + BEO_VITRI_COT_TREN_DAY_1_X) * x_scale, (Shift_y + BEO_VITRI_COT_TREN_DAY_1_Y) * y_scale)
                ' 10
                pts(9) = New Point((Shift_x + THEP_GOC_NGUNG_DUOI_X) * x_scale, (Shift_y + THEP_GOC_NGUNG_DUOI_Y) * y_scale)
                ' 11
                pts(10) = New Point((Shift_x + TAI_DAY_TRENDAY_TAI_DAY_X) * x_scale, (Shift_y + TAI_DAY_TRENDAY_TAI_DAY_Y) * y_scale)
                ' 12
                pts(11) = New Point((Shift_x + BEO_VITRI_COT_TREN_DAY_TAI_DAY_1_X) * x_scale, (Shift_y + BEO_VITRI_COT_TREN_DAY_TAI_DAY_1_Y) * y_scale)
                ' 13
                pts(12) = New Point((Shift_x + MACH_NGUNG_NAP_NGOAI_TREN_DAY_X) * x_scale, (Shift_y + MACH_NGUNG_NAP_NGOAI_TREN_DAY_Y) * y_scale)

                Dim mau_Vach As Color = Color.Orange
                Dim mau_Dien As Color = Color.Silver

                Using pen_Vach As New Pen(mau_Vach, 5), pen_Dien As New Pen(mau_Dien, 2)
                    g.DrawLine(pen_Vach, pts(0), pts(1))  ' ' 1 2
                    g.DrawLine(pen_Dien, pts(1), pts(2))  ' ' 2 3
                    g.DrawLine(pen_Vach, pts(2), pts(3))  ' ' 3 4
                    g.DrawLine(pen_Vach, pts(3), pts(4))  ' ' 4 5
                    g.DrawLine(pen_Vach, pts(4), pts(5))  ' ' 5 6
                    g.DrawLine(pen_Vach, pts(5), pts(6))  ' ' 6 7
                    g.DrawLine(pen_Vach, pts(6), pts(7))  ' ' 7 8
                    g.DrawLine(pen_Dien, pts(7), pts(8))  ' ' 8 9
                    g.DrawLine(pen_Vach, pts(8), pts(9))  ' ' 9 10
                    g.DrawLine(pen_Vach, pts(9), pts(10))  ' ' 10 11
                    g.DrawLine(pen_Vach, pts(10), pts(11))  '' 11 12
                    g.DrawLine(pen_Vach, pts(11), pts(12))  '' 12 13
                    g.DrawLine(pen_Vach, pts(12), pts(0))
                End Using
                '======================================================================
                '   THEP GOC VAT
                If chb_THEP_VAT_GOC.Checked = True Then
                    Dim myPen5 As Pen = New Pen(Color.FromArgb(80, 220, 160), 3)
                    If V_DAY_TRONG > 0 Then
                        g.DrawLine(myPen5, pts(3), pts(4))
                    End If
                    ' THEP GOC 2 ben cua nap 1
                    If V_NAP_TRONG > 0 Then
                        g.DrawLine(myPen5, pts(5), pts(6))
                    End If
                    ' THEP GOC 2 ben cua nap 2

                    If V_DAY_NGOAI > 0 Then
                        ' Drawn only when the chamfer fits within the left part: with TAI_DAY ≤
                        ' V_DAY_NGOAI, point 11 would be at or left of x = 0. Example: TAI_DAY 700
                        ' and V_DAY_NGOAI 100 draw from x 700 to x 600.
                        If TAI_DAY > V_DAY_NGOAI Then
                            g.DrawLine(myPen5, pts(10), pts(11))
                        End If

                    End If
                    myPen5.Dispose()
                End If
            End If
            ' The old image is captured first and disposed only after pic1 shows the new bitmap,
            ' so the control never holds a disposed image; g stays bound to the new bitmap.
            Dim old_Image As System.Drawing.Image = pic1.Image
            pic1.Image = output
            If old_Image IsNot Nothing Then old_Image.Dispose()
        Catch ex As System.Exception
            ' Bắt lỗi 
        End Try
    End Sub
    ''' <summary>
    ''' Draws with g, so it targets the bitmap from the last newbitmap11 call and must follow it.
    ''' Each step adds d to y and 10 more to the offset, so dashes repeat every d + 10 pixels: with
    ''' p1.Y 0, p2.Y 50 and d 5 there are 11 dashes at 0–5, 15–20, … 150–155. Each dash runs from
    ''' p1.X to p2.X, so unequal X values slant it.
    ''' </summary>
    Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim i As Integer
        For y As Double = p1.Y To p2.Y Step d
            g.DrawLine(Pens.White, p1.X, CInt(y + 10 * i), p2.X, CInt(y + d + 10 * i))
            ' The short mark 4 to 6 pixels after a dash appears only while y < p2.Y − 7d; in the
            ' example only after the dashes at y = 0, 5 and 10.
            If y < (p2.Y - d * 7) Then
                g.DrawLine(Pens.White, p1.X, CInt(y + d + 10 * i) + 4, p2.X, CInt(y + d + 10 * i) + 6)
            End If
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Holding the left button draws a temporary small black cross straight onto the control;
    ''' otherwise the position is stored for the Paint handler's full crosshair.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles Picture_2.MouseMove
        ' Kiểm tra phím trái đã nhấn
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' CreateGraphics draws on Picture_2's screen surface, not into its Image, so Clear hides the
    ''' image only until the next repaint, which also erases this cross. Each arm reaches 20 pixels
    ''' from the cursor.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        ' Xóa graphics trước khi vẽ mới
        Using g As Graphics = Picture_2.CreateGraphics()
            g.Clear(Color.White)
            ' Vẽ đường chữ thập
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub
    Private Sub UpdateCrosshairPosition(location As Point)
        ' Kiểm tra xem chuột đang nằm trong phạm vi của PictureBox
        If Picture_2.ClientRectangle.Contains(location) Then
            Picture_2.Cursor = Cursors.Cross
            ' Invalidate only queues a repaint, so the position stored next is what the Paint
            ' handler uses.
            Picture_2.Invalidate()
            lastMousePosition = location ' Lưu vị trí chuột
        Else
            ' Outside the client area only the cursor is reset, so lastMousePosition keeps the
            ' last inside point and the crosshair stays there.
            Picture_2.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Point.Empty is (0, 0), so nothing is drawn before the first stored move or when the stored
    ''' point is exactly the top-left pixel. Lines reach 2000 pixels each way to span the control,
    ''' in white unlike the black left-button cross.
    ''' </summary>
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles Picture_2.Paint
        ' Vẽ hình chữ thập dựa trên vị trí chuột
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' AutoCAD runs this for the command VVB_SXCAD; it opens a new form modally and disposes it
    ''' once the dialog closes, so each run starts from a fresh form.
    ''' </summary>
    <CommandMethod("VVB_SXCAD")>
    Sub SHOW_VE_VACH_BE()
        With New main_Vach_Be
            .ShowDialog()
            .Dispose()
        End With
    End Sub
End Class
