' Draws a section view titled MẶT CẮT B-B of a footing into the active AutoCAD drawing, with every
' point given relative to the footing's lower-left corner at (0, 0) and shifted by (x0, y0) inside
' each helper. The footing is B1 + B2 + B3 wide and H1 + H2 + H3 high. The method first reads
' numeric fields out of the '$'-separated parameter string. It then calls shared drawing helpers
' in this order: footing block, layer beneath it, axis line, side outlines, bottom and top bar
' layers, starter bars, ties, dimension chains, optional sand and pile hatches, and finally the
' title. Several branches are chosen by flag-like fields of that string, so the field order in
' Strings must match the indexes read here.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Internal.PropertyInspector
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports TextBox = System.Windows.Controls.TextBox
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.Windows
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports Microsoft.Web.WebView2.Wpf
Imports Microsoft.Web.WebView2.Core
Partial Public Class cls_mongDonNew

    Public Shared Function VeMongMCDon(x0 As Double, y0 As Double, Strings As String, B1 As Double, B2 As Double, B3 As Double, L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, V1 As Double, V2 As Double, V3 As Double, V4 As Double, SH As String, SL As Double, SLA As Double, TenCK As String, SLCauKien As Double) As ObjectId
        Dim id_Line As New ObjectId
        ' Every database change below happens inside this Using block, so the lock on the document
        ' from EDs.DOC is held for the whole drawing sequence and released even if a helper
        ' throws.
        Using EDs.DOC.LockDocument
            ' Strings must split into at least 47 fields, because index 46 is read below and a
            ' shorter string throws on indexing. A field that does not parse as a number under the
            ' current culture leaves its variable at 0, which switches off the branches guarded by
            ' '> 0' and selects the '= 0' cases.
            Dim Strs = Strings.Split("$")
            Dim Caochuan As Double
            Double.TryParse(Strs(1), Caochuan)
            Dim l_FB_Coc As Double
            Double.TryParse(Strs(6), l_FB_Coc)
            Dim t_FB_Coc As Double
            Double.TryParse(Strs(7), t_FB_Coc)
            Dim lot_LG1_LC1 As Double
            Double.TryParse(Strs(11), lot_LG1_LC1)
            Dim lot_LG2_LC2 As Double
            Double.TryParse(Strs(12), lot_LG2_LC2)
            Dim lot_LG3_LC3 As Double
            Double.TryParse(Strs(13), lot_LG3_LC3)
            Dim lot_LG4_LC4 As Double
            Double.TryParse(Strs(14), lot_LG4_LC4)
            Dim lot_LT1_CT1 As Double
            Double.TryParse(Strs(15), lot_LT1_CT1)
            Dim lot_LT2_CT2 As Double
            Double.TryParse(Strs(16), lot_LT2_CT2)
            Dim lot_Le_Canh As Double
            Double.TryParse(Strs(17), lot_Le_Canh)
            Dim lot_Chieu_Cao_Giang As Double
            Double.TryParse(Strs(18), lot_Chieu_Cao_Giang)
            Dim lot_Le_Giang As Double
            Double.TryParse(Strs(19), lot_Le_Giang)
            Dim lot_Le_Dat As Double
            Double.TryParse(Strs(20), lot_Le_Dat)
            Dim lot_Du_Len_Dat As Double
            Double.TryParse(Strs(21), lot_Du_Len_Dat)
            Dim lot_He_So_Truong_Do As Double
            Double.TryParse(Strs(22), lot_He_So_Truong_Do)
            Dim lot_Do_Day_Ban_Dap_Cot As Double
            Double.TryParse(Strs(23), lot_Do_Day_Ban_Dap_Cot)
            Dim lot_KC_Hai_canh_Bdc As Double
            Double.TryParse(Strs(24), lot_KC_Hai_canh_Bdc)
            Dim lot_SL_Bdc As Double
            Double.TryParse(Strs(25), lot_SL_Bdc)
            Dim lot_fv_Ban_DP_cot As Double
            Double.TryParse(Strs(26), lot_fv_Ban_DP_cot)
            Dim lot_Fv_Cot_Daiphu As Double
            Double.TryParse(Strs(27), lot_Fv_Cot_Daiphu)
            Dim lot_F_Cot_DP_ra_thep As Double
            Double.TryParse(Strs(28), lot_F_Cot_DP_ra_thep)
            Dim lot_Fv_Cot_DP_ra_thep As Double
            Double.TryParse(Strs(29), lot_Fv_Cot_DP_ra_thep)
            Dim lot_KC_Hai_canh_F_DP_ra_Thep As Double
            Double.TryParse(Strs(30), lot_KC_Hai_canh_F_DP_ra_Thep)
            Dim lot_SL_F_2_Hai_canh As Double
            Double.TryParse(Strs(31), lot_SL_F_2_Hai_canh)
            Dim lot_DK_Thep_F_2_Hai_canh As Double
            Double.TryParse(Strs(32), lot_DK_Thep_F_2_Hai_canh)
            Dim lot_So_Luong_Thanh_Di_Muc As Double
            Double.TryParse(Strs(33), lot_So_Luong_Thanh_Di_Muc)
            Dim lot_Buoc_Thep_Di_Muc As Double
            Double.TryParse(Strs(34), lot_Buoc_Thep_Di_Muc)
            Dim lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM As Double
            Double.TryParse(Strs(35), lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM)
            Dim lot_Buoc_Ngang_Thep_Cot As Double
            Double.TryParse(Strs(36), lot_Buoc_Ngang_Thep_Cot)
            Dim lot_Cho_Chon_Bon_Canh_Cot As Double
            Double.TryParse(Strs(37), lot_Cho_Chon_Bon_Canh_Cot)
            Dim lot_Cho_Chon_Hai_Canh_Cot_Md_H_D As Double
            Double.TryParse(Strs(38), lot_Cho_Chon_Hai_Canh_Cot_Md_H_D)
            Dim lot_Cho_Chon_Hai_Canh_Cot_Md_L_W As Double
            Double.TryParse(Strs(39), lot_Cho_Chon_Hai_Canh_Cot_Md_L_W)
            Dim lot_Vi_Tri_Giang_Truoc As Double
            Double.TryParse(Strs(40), lot_Vi_Tri_Giang_Truoc)
            Dim lot_Vi_Tri_Giang_Sau As Double
            Double.TryParse(Strs(41), lot_Vi_Tri_Giang_Sau)
            Dim lot_F_Dai_Cau_Canh_dai_Truoc As Double
            Double.TryParse(Strs(42), lot_F_Dai_Cau_Canh_dai_Truoc)
            Dim lot_Kc_F_Dai_Cau_Canh_dai_Truoc As Double
            Double.TryParse(Strs(43), lot_Kc_F_Dai_Cau_Canh_dai_Truoc)
            Dim lot_F_Dai_Cau_Canh_dai_Sau As Double
            Double.TryParse(Strs(44), lot_F_Dai_Cau_Canh_dai_Sau)
            Dim lot_Kc_F_Dai_Cau_Canh_dai_Sau As Double
            Double.TryParse(Strs(45), lot_Kc_F_Dai_Cau_Canh_dai_Sau)
            Dim lot_do_dai_thanh_cu As Double
            Double.TryParse(Strs(46), lot_do_dai_thanh_cu)


            ' The footing block is drawn first from the raw parameter string and the nine size
            ' values; SLA is passed already multiplied by SL, as in the next call.
            cmd_Khoi3D.HinhMongDon(x0, y0, Strings, LA_BT, B1, B2, B3, L1, L2, L3, H1, H2, H3, V1, V2, V3, V4, "MC", Khoi3dMongDon, SL, SLA * SL, TenCK, SLCauKien)
            ' LỚP BÊ TÔNG LÓT MÓNG
            cmd_Khoi3D.HinhHopChuNhat(x0 - lot_Buoc_Thep_Di_Muc, y0 - lot_Le_Dat, Strings, LA_KHAC, lot_Buoc_Thep_Di_Muc + B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, lot_SL_F_2_Hai_canh + L1 + L2 + L3 + lot_DK_Thep_F_2_Hai_canh, lot_Le_Dat, "MC", Khoi3dBeTongLot, SL, SLA * SL, TenCK, SLCauKien)


            ' The hatch covers the same area as the rectangle just drawn: x from
            ' -lot_Buoc_Thep_Di_Muc to B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, and y from
            ' -lot_Le_Dat to 0. Those two fields therefore act as the left and right overhangs of
            ' that layer beyond the footing.
            Call HacthHCN(-lot_Buoc_Thep_Di_Muc, -lot_Le_Dat, B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, 0, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, x0, y0)
            KyHieuFaR(B1 + B2 + B3, -lot_Le_Dat / 2, 0, 150, "LỚP BÊ TÔNG LÓT MÓNG", "", x0, y0)


            ' Horizontal offset of the vertical dimension chain to the left of the section; it is
            ' four times caochu_MD, the same value that sets the title height at the end.
            Dim C_Au_Truc As Double = 4 * caochu_MD
            Dim C_Au_Truc_2_canh_cot_dai_phu As Double
            ' Fixed depth of 686 shared by the optional layers at the end: the base sand layer
            ' reaches 686 below the lower layer, and the pile hatches start at y = -686.
            Dim K_C_F_Dai_cau_y As Double = 686

            ' These are the same two conditions that enable the hatched layers at the end, so
            ' whenever either layer is drawn the horizontal dimensions are pushed 686 lower to
            ' clear it. For example, caochu_MD = 250 gives 1000 without those layers and 1686 with
            ' them.
            If lot_Vi_Tri_Giang_Sau > 0 Or lot_do_dai_thanh_cu > 0 Then
                C_Au_Truc_2_canh_cot_dai_phu = 4 * caochu_MD + K_C_F_Dai_cau_y
            Else
                C_Au_Truc_2_canh_cot_dai_phu = 4 * caochu_MD
            End If

            ' Vertical axis line at x = B1 + B2 + B3 - lot_LG2_LC2. It runs from the horizontal
            ' dimension level up past the footing top by Neo_thep_MD * lot_KC_Hai_canh_Bdc, and
            ' the horizontal dimension chain below is split at this same x.
            Addline3(B1 + B2 + B3 - lot_LG2_LC2, -(C_Au_Truc_2_canh_cot_dai_phu), B1 + B2 + B3 - lot_LG2_LC2, H1 + H2 + H3 + Neo_thep_MD * lot_KC_Hai_canh_Bdc, LA_TRUC, "ByLayer", 5, x0, y0)

            ' Each side needs a non-zero overhang on that side, so a side with no overhang gets
            ' neither its Ve_Giang call nor its Ve_Dat call; the Ve_Giang calls also need
            ' lot_Le_Canh > 0.
            If lot_Le_Canh > 0 And lot_Buoc_Thep_Di_Muc > 0 Then
                Ve_Giang_L(B3, H1 + H2 + H3 - lot_Chieu_Cao_Giang, lot_Le_Giang, B3, x0, y0)
            End If
            If lot_Le_Canh > 0 And lot_So_Luong_Thanh_Di_Muc > 0 Then
                Ve_Giang_R(B3 + B2, H1 + H2 + H3 - lot_Chieu_Cao_Giang, lot_Le_Giang, lot_Chieu_Cao_Giang, B1, x0, y0)
            End If
            If lot_Buoc_Thep_Di_Muc > 0 Then Ve_Dat_L(B3, H1 + H2 + H3 - lot_LT2_CT2, B3, x0, y0)

            If lot_So_Luong_Thanh_Di_Muc > 0 Then Ve_Dat_R(B3 + B2, H1 + H2 + H3 - lot_LT2_CT2, lot_LT2_CT2, B1, x0, y0)

            ' The lengths passed to the two calls, lot_LT1_CT1 and H1 + H2 + H3 - lot_LT1_CT1, add
            ' up to the full footing height.
            ChenCD_R(B3 + B2, H1 + H2 + H3, lot_LT1_CT1, x0, y0)
            ChenCD_R(B1 + B2 + B3, 0, H1 + H2 + H3 - lot_LT1_CT1, x0, y0)
            ' Drawn only when lot_Cho_Chon_Bon_Canh_Cot is 0, and centred in the middle width B2:
            ' with B2 = 600 and t_FB_Coc = 300 it starts at B3 + 150.
            If lot_Cho_Chon_Bon_Canh_Cot = 0 Then Ve_Cot_T1(B3 + (B2 - t_FB_Coc) / 2, H1 + H2 + H3, t_FB_Coc, 100, x0, y0)

            '-- chống đắn
            Dim SL_CDan_2_huong_ngang As Double = Math.Ceiling((B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM) / lot_Fv_Cot_DP_ra_thep) + 1
            ' Bar count per direction is the clear length (total size minus cover at both ends)
            ' divided by the spacing, rounded up, plus one for the starting bar. For example, L1 +
            ' L2 + L3 = 2000 with cover 50 and spacing 200 gives Ceiling(1900 / 200) + 1 = 11.
            Dim SL_CDan_2_huong_doc As Double = Math.Ceiling((L1 + L2 + L3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM) / lot_KC_Hai_canh_F_DP_ra_Thep) + 1
            ' F_Cot, fixed at 10, stacks one bar layer on another (2 * F_Cot apart) and lifts the
            ' end-on bar rows off the cover line; the 25 below insets those rows further from each
            ' side.
            Dim F_Cot As Double = 10
            Dim tham_norlazo_vi_tri_chieu_day_bdc As Double = 25

            Dim toa_do_THCD_day_len_lop_sat As Double
            Dim toa_do_thcd_lop_dai_phu As Double


            ' Chooses which crossing layer sits nearer the concrete face. With cover 50, a
            ' positive lot_Cho_Chon_Hai_Canh_Cot_Md_L_W puts the top bars 50 below H1 and the
            ' bottom mark-2 bars at 70; otherwise the top bars go 70 below H1 and the bottom bars
            ' sit at 50.
            If lot_Cho_Chon_Hai_Canh_Cot_Md_L_W > 0 Then
                '2 lop di muc
                toa_do_THCD_day_len_lop_sat = lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM
                toa_do_thcd_lop_dai_phu = toa_do_THCD_day_len_lop_sat + 2 * F_Cot

            Else
                '1 lop di muc
                toa_do_THCD_day_len_lop_sat = lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot
                toa_do_thcd_lop_dai_phu = lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM
            End If
            ' Whenever lot_Du_Len_Dat > 0, a bottom layer (marks 1, 2) and a top layer (1a, 2a)
            ' are drawn, identically in both outer branches. With lot_Du_Len_Dat = 0, a positive
            ' lot_Cho_Chon_Hai_Canh_Cot_Md_H_D draws mark 2 as one U-shaped bar turned up the
            ' sides; otherwise only the straight bottom layer is drawn.
            If lot_Cho_Chon_Hai_Canh_Cot_Md_H_D > 0 Then
                ' ve CDan doc
                If lot_Du_Len_Dat > 0 Then

                    ' Straight mark-2 bar between the side covers at height
                    ' toa_do_thcd_lop_dai_phu, with its count taken from SL_CDan_2_huong_doc.
                    AddTH2(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, "B", TenCK, SLA, "2", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    ' Row of mark-1 bars seen end-on. It starts 25 + cover in from the left and
                    ' F_Cot above the cover line, and spans the width less 2 * (25 + cover) at
                    ' spacing lot_Fv_Cot_DP_ra_thep.
                    AddTH2MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    ' Mark 2a runs from (cover, cover) up to (cover, H1 -
                    ' toa_do_THCD_day_len_lop_sat), across, and back down to (B - cover, cover),
                    ' so its legs reach the bottom cover line.
                    AddTH9(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_THCD_day_len_lop_sat, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_THCD_day_len_lop_sat, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, TenCK, SLA, "2a", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    ' The top end-on row mirrors the bottom one and is placed cover + F_Cot below
                    ' H1.
                    AddTH9MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + H1 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM - F_Cot, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1a", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    ' Bottom marks get a leader offset of -300 and top marks +200, and the
                    ' side-bar labels sit 150 in from the right face. '%%c' is AutoCAD's
                    ' diameter-symbol code; the text continues with the bar value,
                    ' ky_hieu_rai_thep_MD and the spacing value.
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, -300, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, toa_do_thcd_lop_dai_phu, -300, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2", x0, y0)
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM - F_Cot, 200, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1a", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, H1 - toa_do_THCD_day_len_lop_sat, 200, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2a", x0, y0)
                Else
                    ' With no top layer, mark 2 is drawn as a U. It goes down from (cover, H1 -
                    ' toa_do_thcd_lop_dai_phu) to the bottom at toa_do_thcd_lop_dai_phu, across,
                    ' and back up the right side to the same height.
                    AddTH9T(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_thcd_lop_dai_phu, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_thcd_lop_dai_phu, TenCK, SLA, "2", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    AddTH9MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, -300, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, toa_do_thcd_lop_dai_phu, 200, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2", x0, y0)
                End If
            Else
                If lot_Du_Len_Dat > 0 Then
                    AddTH2(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, "B", TenCK, SLA, "2", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    AddTH2MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    AddTH9(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_THCD_day_len_lop_sat, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - toa_do_THCD_day_len_lop_sat, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, TenCK, SLA, "2a", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    AddTH9MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + H1 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM - F_Cot, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1a", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, -300, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, toa_do_thcd_lop_dai_phu, -300, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2", x0, y0)
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, H1 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM - F_Cot, 200, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1a", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, H1 - toa_do_THCD_day_len_lop_sat, 200, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2a", x0, y0)
                Else
                    ' Only the bottom layer is drawn here, and its mark-2 label uses the +200
                    ' offset like the U-bar case.
                    AddTH2(x0, y0, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, B1 + B2 + B3 - lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, toa_do_thcd_lop_dai_phu, "B", TenCK, SLA, "2", lot_F_Cot_DP_ra_thep, SL_CDan_2_huong_doc, "MIVELIA.MBD.TCT.MB")
                    AddTH2MC_Ar(x0 + tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, y0 + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, B1 + B2 + B3 - 2 * lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, B1 + B2 + B3 - 2 * (tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM), lot_Fv_Cot_DP_ra_thep, TenCK, SLA, "1", lot_Fv_Cot_Daiphu, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(tham_norlazo_vi_tri_chieu_day_bdc + lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM, lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + F_Cot, -300, 50, "%%c" & lot_Fv_Cot_Daiphu & ky_hieu_rai_thep_MD & lot_Fv_Cot_DP_ra_thep, "1", x0, y0)
                    KyHieuFaL(B1 + B2 + B3 - 150, toa_do_thcd_lop_dai_phu, 200, 50, "%%c" & lot_F_Cot_DP_ra_thep & ky_hieu_rai_thep_MD & lot_KC_Hai_canh_F_DP_ra_Thep, "2", x0, y0)
                End If
            End If


            ' thep dai
            Dim to_do_x_Nep_Tren_in_plan As Double = B3 + (B2 - t_FB_Coc) / 2 + lot_Vi_Tri_Giang_Truoc
            ' Both starter-bar positions sit lot_Vi_Tri_Giang_Truoc inside the column faces,
            ' mirrored about the column centre. B3 = 1000, B2 = 600, t_FB_Coc = 300 and an inset
            ' of 40 give 1190 and 1410, which are 220 apart. That 220 equals t_FB_Coc - 2 *
            ' lot_Vi_Tri_Giang_Truoc, the tie width used below.
            Dim to_do_x_Nep_duoi_in_plan As Double = B3 + B2 - (B2 - t_FB_Coc) / 2 - lot_Vi_Tri_Giang_Truoc
            Dim chieu_dai_lot_Chan_Nep_dai_2_ben As Double
            Dim chieu_dai_lot_Chan_Nep_dai_ben_ngoai As Double
            Dim chieu_dai_rai_thep_dai As Double
            ' The foot of the left end bar turns left (negative) when B3 is longer than
            ' thep_chan_Cot_MD, and right otherwise.
            If B3 > thep_chan_Cot_MD Then
                chieu_dai_lot_Chan_Nep_dai_2_ben = -thep_chan_Cot_MD
            Else
                chieu_dai_lot_Chan_Nep_dai_2_ben = thep_chan_Cot_MD
            End If
            ' The foot of the right end bar turns right only when B1 is at least thep_chan_Cot_MD;
            ' a shorter B1 turns it back left.
            If B1 < thep_chan_Cot_MD Then
                chieu_dai_lot_Chan_Nep_dai_ben_ngoai = -thep_chan_Cot_MD
            Else
                chieu_dai_lot_Chan_Nep_dai_ben_ngoai = thep_chan_Cot_MD
            End If

            Dim chieu_day_thep_1a_A1 As Double
            Dim Thep_1b_A1 As String
            ' With lot_Cho_Chon_Bon_Canh_Cot = 1 the bars stop at the footing top. Otherwise they
            ' rise above it by Neo_thep_MD * lot_KC_Hai_canh_Bdc rounded to whole units, e.g. 40 *
            ' 16 = 640.
            If lot_Cho_Chon_Bon_Canh_Cot = 1 Then
                chieu_day_thep_1a_A1 = H1 + H2 + H3
                chieu_dai_rai_thep_dai = chieu_day_thep_1a_A1
                Thep_1b_A1 = "3"
            Else
                ' Mode 1 gives the interior bars (mark 3a) twice the anchorage, while the left end
                ' bar keeps a single anchorage.
                If lot_Buoc_Ngang_Thep_Cot = 1 Then
                    '===chieu day thanh dai A1
                    chieu_day_thep_1a_A1 = H1 + H2 + H3 + Math.Round(Neo_thep_MD * lot_KC_Hai_canh_Bdc, 0)
                    '===chieu dai rai
                    chieu_dai_rai_thep_dai = H1 + H2 + H3 + 2 * Math.Round(Neo_thep_MD * lot_KC_Hai_canh_Bdc, 0)
                    Thep_1b_A1 = "3a"
                Else
                    chieu_day_thep_1a_A1 = H1 + H2 + H3 + Math.Round(Neo_thep_MD * lot_KC_Hai_canh_Bdc, 0)
                    chieu_dai_rai_thep_dai = chieu_day_thep_1a_A1
                    Thep_1b_A1 = "3"
                End If
            End If
            '----------------------------Ve_thep_dai_A1()( canh trai (L))---------------------------------------------------
            AddTH6CC(x0, y0, to_do_x_Nep_Tren_in_plan + chieu_dai_lot_Chan_Nep_dai_2_ben,
                     lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                     to_do_x_Nep_Tren_in_plan,
                     lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                     to_do_x_Nep_Tren_in_plan, chieu_day_thep_1a_A1,
                    "L", TenCK, SLA, "3", lot_KC_Hai_canh_Bdc, lot_He_So_Truong_Do / 2, "MIVELIA.MBD.TCT.MB")
            ' Number of starter bars across the column, end bars included: lot_Do_Day_Ban_Dap_Cot
            ' = 8 gives (8 + 4) / 2 = 6. With the 220 core from the earlier example, the spacing
            ' is 220 / 5 = 44, and the loop adds 4 interior bars at 44, 88, 132 and 176 right of
            ' the left bar. An odd value gives a fractional count, and the loop limit is then
            ' rounded to an Integer.
            Dim SL_THep_A1 As Double = (lot_Do_Day_Ban_Dap_Cot + 4) / 2
            Dim K_c_2A1 As Double = (t_FB_Coc - 2 * lot_Vi_Tri_Giang_Truoc) / (SL_THep_A1 - 1)
            For i As Integer = 1 To SL_THep_A1 - 2
                Dim K_C_Trai_2_THepA1 As Double = i * K_c_2A1
                ' Interior bars take mark Thep_1b_A1 and length chieu_dai_rai_thep_dai, while the
                ' left end bar keeps mark 3 and the single-anchorage length. Their last numeric
                ' argument is 2 instead of lot_He_So_Truong_Do / 2.
                AddTH6CC(x0 + K_C_Trai_2_THepA1, y0, to_do_x_Nep_Tren_in_plan + chieu_dai_lot_Chan_Nep_dai_2_ben,
                        lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                        to_do_x_Nep_Tren_in_plan,
                        lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                        to_do_x_Nep_Tren_in_plan, chieu_dai_rai_thep_dai,
                        "L", TenCK, SLA, Thep_1b_A1, lot_KC_Hai_canh_Bdc, 2, "MIVELIA.MBD.TCT.MB")
            Next
            '---------------------------------------Ve_thep_dai_A1()(canh phai (R))----------------------------------------------------
            AddTH6CC(x0, y0, to_do_x_Nep_duoi_in_plan + chieu_dai_lot_Chan_Nep_dai_ben_ngoai,
                     lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                     to_do_x_Nep_duoi_in_plan,
                     lot_kHONG_Norlazo_Nhieu_Kich_Thuoc_DM + 2 * F_Cot,
                     to_do_x_Nep_duoi_in_plan, If(lot_Buoc_Ngang_Thep_Cot = 1, chieu_dai_rai_thep_dai, chieu_day_thep_1a_A1),
                    "R", TenCK, SLA, Thep_1b_A1, lot_KC_Hai_canh_Bdc, lot_He_So_Truong_Do / 2, "MIVELIA.MBD.TCT.MB")
            '------------------------------------Ve_Gia_Cong_thep_Dai_Aii()------------------------------------------------
            Dim So_Luong_Thep_A_ii As Double

            ' Ties are spread from 0 up to either H1 + H2 + H3 - lot_Vi_Tri_Giang_Truoc - 150 or
            ' H1 + H2 + H3 + 50 - 150. For example, a height of 1500 with spacing 200 in the
            ' second case gives Ceiling(1400 / 200) = 7 ties.
            If lot_Cho_Chon_Bon_Canh_Cot = 1 Then
                So_Luong_Thep_A_ii = Math.Ceiling((H1 + H2 + H3 - lot_Vi_Tri_Giang_Truoc - 150) / lot_fv_Ban_DP_cot)
            Else
                So_Luong_Thep_A_ii = Math.Ceiling((H1 + H2 + H3 + 50 - 150) / lot_fv_Ban_DP_cot) 'thanh di muc tao bu cao 50
            End If

            ' Dividing the same length by count - 1 puts the first tie at 0 and the last at the
            ' full length; the example above gives 1400 / 6 ≈ 233.3, slightly wider than the
            ' nominal spacing.
            Dim Buoc_Thep_dai_Aii As Double = (H1 + H2 + H3 + If(lot_Cho_Chon_Bon_Canh_Cot = 1, -lot_Vi_Tri_Giang_Truoc, 50) - 150) / (So_Luong_Thep_A_ii - 1)
            Dim to_do_theo_L_Aii_1 As Double
            Dim to_do_theo_L_Aii_2 As Double

            ' The y values of the fifth and sixth ties (i = 4 and 5) are kept for the labels
            ' below; with fewer ties the unset value stays 0 and that label lands at the footing
            ' base.
            For i As Integer = 0 To So_Luong_Thep_A_ii - 1
                Dim to_do_theo_L_Aii As Double = i * Buoc_Thep_dai_Aii
                ' All ties share x = to_do_x_Nep_Tren_in_plan, the value 150 and the two inset
                ' sizes; only the y offset changes per iteration.
                AddTH14Dai(x0, y0 + to_do_theo_L_Aii, to_do_x_Nep_Tren_in_plan, 150, t_FB_Coc - 2 * lot_Vi_Tri_Giang_Truoc, l_FB_Coc - 2 * lot_Vi_Tri_Giang_Truoc, TenCK, SLA, "4", lot_SL_Bdc, 1, "MIVELIA.MBD.TCT.MC")
                If i = 4 Then to_do_theo_L_Aii_1 = to_do_theo_L_Aii
                If i = 5 Then to_do_theo_L_Aii_2 = to_do_theo_L_Aii
            Next
            KyHieuFaR(to_do_x_Nep_Tren_in_plan + (t_FB_Coc - 2 * lot_Vi_Tri_Giang_Truoc) / 2, to_do_theo_L_Aii_1, 100, L2 / 2, "%%c" & lot_SL_Bdc & ky_hieu_rai_thep_MD & lot_fv_Ban_DP_cot, "4", x0, y0)
            ' In this text '+' binds before '&', so the two values are added first and the sum is
            ' then concatenated: 4 and 8 with 16 give "12%%c16".
            KyHieuFaL(to_do_x_Nep_Tren_in_plan, to_do_theo_L_Aii_2 + 50, 0, L2 / 2, lot_He_So_Truong_Do + lot_Do_Day_Ban_Dap_Cot & "%%c" & lot_KC_Hai_canh_Bdc, "3", x0, y0)

            '----------------------------- dong quy trục -----------------------------
            If lot_Buoc_Thep_Di_Muc > 0 Then AddDimSXC(-lot_Buoc_Thep_Di_Muc, -C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu - kc2dim, 0, x0, y0)
            ' Upper horizontal dimension row, kc2dim below the dimension level: left overhang,
            ' edge to axis, axis to right edge, right overhang, each skipped when its length would
            ' be zero or less. The overall width sits one row lower, at 2 * kc2dim.
            If lot_LG2_LC2 < B1 + B2 + B3 Then AddDimSXC(0, -C_Au_Truc_2_canh_cot_dai_phu, B1 + B2 + B3 - lot_LG2_LC2, 0 - C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu - kc2dim, 0, x0, y0)
            If lot_LG2_LC2 > 0 Then AddDimSXC(B1 + B2 + B3 - lot_LG2_LC2, -C_Au_Truc_2_canh_cot_dai_phu, B1 + B2 + B3, 0 - C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu - kc2dim, 0, x0, y0)
            If lot_So_Luong_Thanh_Di_Muc > 0 Then AddDimSXC(B1 + B2 + B3, -C_Au_Truc_2_canh_cot_dai_phu, B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, 0 - C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu - kc2dim, 0, x0, y0)
            AddDimSXC(0, -C_Au_Truc_2_canh_cot_dai_phu, B1 + B2 + B3, 0 - C_Au_Truc_2_canh_cot_dai_phu, 0, -C_Au_Truc_2_canh_cot_dai_phu - 2 * kc2dim, 0, x0, y0)

            ' Vertical chain at x = -C_Au_Truc, rotated 90 degrees. It dimensions the lower layer,
            ' H1, H2 (only when non-zero), H3, and the projection of the starter bars when they
            ' rise above the top; the overall height goes one kc2dim further out.
            AddDimSXC(-(C_Au_Truc), -lot_Le_Dat, -(C_Au_Truc), 0, -(C_Au_Truc) - kc2dim, 0, 90, x0, y0)
            AddDimSXC(-(C_Au_Truc), 0, -(C_Au_Truc), H1, -(C_Au_Truc) - kc2dim, 0, 90, x0, y0)
            If H2 > 0 Then AddDimSXC(-(C_Au_Truc), H1, -(C_Au_Truc), H1 + H2, -(C_Au_Truc) - kc2dim, 0, 90, x0, y0)
            AddDimSXC(-(C_Au_Truc), H1 + H2, -(C_Au_Truc), H1 + H2 + H3, -(C_Au_Truc) - kc2dim, 0, 90, x0, y0)
            If lot_Cho_Chon_Bon_Canh_Cot = 0 Then AddDimSXC(-(C_Au_Truc), H1 + H2 + H3, -(C_Au_Truc), H1 + H2 + H3 + Neo_thep_MD * lot_KC_Hai_canh_Bdc, -(C_Au_Truc) - kc2dim, 0, 90, x0, y0)
            AddDimSXC(-(C_Au_Truc), 0, -(C_Au_Truc), H1 + H2 + H3, -(C_Au_Truc) - 2 * kc2dim, 0, 90, x0, y0)

            ' Column width B2 dimension, placed C_Au_Truc below the footing top.
            AddDimSXC(B3, H1 + H2 + H3 - (C_Au_Truc), B3 + B2, H1 + H2 + H3 - (C_Au_Truc), 0, H1 + H2 + H3 - (C_Au_Truc) - kc2dim, 0, x0, y0)
            '----------------------------- Hatch cát đệm -----------------------------
            ' cat đệm đầu cừ
            If lot_Vi_Tri_Giang_Sau > 0 Then
                ' Sand hatch under the lower layer with depth lot_Kc_F_Dai_Cau_Canh_dai_Sau,
                ' across the same overall width as that layer.
                Call HacthHCN(-lot_Buoc_Thep_Di_Muc, -lot_Le_Dat - lot_Kc_F_Dai_Cau_Canh_dai_Sau, B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, -lot_Le_Dat, LA_KHAC, LA_KHAC, "AR-SAND", False, hatch_bt_MD, x0, y0)

                ' Ten pile hatches share the total width plus one pile width. Overhangs of 100, B1
                ' + B2 + B3 = 2000 and a pile width of 100 give a pitch of 2300 / 10 = 230, so
                ' piles start at -100, 130, 360 and so on up to 1970.
                Dim khoang_cach_theo_X_dong_coc As Double = (lot_Buoc_Thep_Di_Muc + B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc + lot_Kc_F_Dai_Cau_Canh_dai_Truoc) / 10
                Dim toa_do_theo_X As Double = 0
                For i_cocDau As Integer = 1 To 10
                    ' Each pile is lot_Kc_F_Dai_Cau_Canh_dai_Truoc wide and spans from y = -686 up
                    ' to -lot_Le_Dat, with a hatch scale three times the usual one.
                    If lot_Vi_Tri_Giang_Sau > 0 Then Call HacthCuTram(-lot_Buoc_Thep_Di_Muc + toa_do_theo_X, -K_C_F_Dai_cau_y, -lot_Buoc_Thep_Di_Muc + toa_do_theo_X + lot_Kc_F_Dai_Cau_Canh_dai_Truoc, -lot_Le_Dat, LA_KHAC, LA_KHAC, "ANSI34", False, hatch_bt_MD * 3, x0, y0)
                    toa_do_theo_X += khoang_cach_theo_X_dong_coc
                Next
                KyHieuFaR(B1 + B2 + B3, -lot_Le_Dat - lot_Kc_F_Dai_Cau_Canh_dai_Sau / 2, 0, 150, "LỚP CÁT ĐỆM ĐẦU CỪ", "", x0, y0)
                ' The note divides lot_F_Dai_Cau_Canh_dai_Truoc by 1000 to show the length in
                ' metres, so 4000 prints L=4M. It then quotes the pile width and
                ' lot_F_Dai_Cau_Canh_dai_Sau.
                KyHieuFaR(B1 + B2 + B3, -lot_Le_Dat - lot_Kc_F_Dai_Cau_Canh_dai_Sau - 100, 0, 150, "CỪ TRÀM L=" & lot_F_Dai_Cau_Canh_dai_Truoc / 1000 & "M, ĐK=" & lot_Kc_F_Dai_Cau_Canh_dai_Truoc & "MM, MẬT ĐỘ " & lot_F_Dai_Cau_Canh_dai_Sau & "CÂY/M2", "", x0, y0)

            End If


            ' cat đệm đáy mong
            If lot_do_dai_thanh_cu > 0 Then
                ' Sand hatch of the fixed 686 depth directly under the lower layer, across the
                ' same overall width, labelled at half its depth.
                Call HacthHCN(-lot_Buoc_Thep_Di_Muc, -lot_Le_Dat - K_C_F_Dai_cau_y, B1 + B2 + B3 + lot_So_Luong_Thanh_Di_Muc, -lot_Le_Dat, LA_KHAC, LA_KHAC, "AR-SAND", False, hatch_bt_MD, x0, y0)
                KyHieuFaR(B1 + B2 + B3, -lot_Le_Dat - K_C_F_Dai_cau_y / 2, 0, 150, "LỚP CÁT ĐỆM ĐÁY MÓNG", "", x0, y0)
            End If

            ' Title text sits 5 * Neo_thep_MD below the overall width dimension row and 310 left
            ' of the footing centre, at 1.5 times caochu_MD; '%%u' underlines it.
            AddTextSXC((B1 + B2 + B3) / 2 - 310, -(C_Au_Truc_2_canh_cot_dai_phu) - (2 * kc2dim) - (5 * Neo_thep_MD), "%%uMẶT CẮT B-B", (1.5 * caochu_MD), LA_TEXT, 0.7, 0, x0, y0)
        End Using
        Return id_Line
    End Function
End Class
