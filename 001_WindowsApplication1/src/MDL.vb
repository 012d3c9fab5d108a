' Sizes longitudinal steel for a rectangular beam from Form1 inputs and writes the steel areas and
' a steel percentage back to Form1. CAL_Beam_Type builds a distributed load, turns it into a
' maximum moment and shear by the support type chosen in cboBeamType, then passes the moment to
' Tinh_Thep_Doc_by_Ho_Ex. CAL_Beam2_Type skips the load step and takes the moment as typed. Both
' use the module-level material constants, which Relist_MAT_Info lists in a grid.
Option Explicit

Module MDL

#Region "SYSTEM MATERIAL CONSTANTS"
    ' Material Constants
    Public SYS_MAT_Rb As Decimal = 0.017D
    Public SYS_MAT_Rbt As Decimal = 0.017D
    Public SYS_MAT_Eb As Decimal = 0.017D
    Public SYS_MAT_Rs As Decimal = 0.365D
    Public SYS_MAT_Rsc As Decimal = 0.365D
#End Region

#Region "BEAM"

    ''' <summary>
    ''' These are matched against cboBeamType.SelectedItem, so the combo items must equal these
    ''' strings exactly.
    ''' </summary>
    Public SYS_TEXT_BEAM_TYPE_01_NGAM As String = "Dầm 2 đầu ngàm"
    Public SYS_TEXT_BEAM_TYPE_02_KHOP As String = "Dầm 2 đầu khớp"
    Public SYS_TEXT_BEAM_TYPE_03_CONGXON As String = "Dầm console"

    Public Sub CAL_Beam_Type()
        With Form1
            ' Tính toán thép cho dầm hay dầm

            'Đơn vị cm
            'Đơn vị cm2 cho diện tích thép dầm
            Dim M_B As Decimal = Val(.txtBEAM_B.Text)
            ' Val gives 0 for empty or non-numeric text, so a blank box enters the calculation as
            ' zero.
            Dim M_H As Decimal = Val(.txtBEAM_H.Text)

            ' khoảng cách cốt thép
            Dim M_a As Decimal = Val(.txtBEAM_a.Text)
            Dim M_macdinh As Decimal = Val(.txtBeam_Ac.Text)

            Dim M_L As Decimal = Val(.txtBEAM_Ld.Text)
            Dim M_Ltuong As Decimal = Val(.txtBEAM_Ls.Text)

            Dim M_Hts As Decimal = Val(.txtBEAM_Hs.Text)
            Dim M_qstuong As Decimal = Val(.txtBEAM_qs.Text)

            Dim M_qt As Decimal = Val(.txtBEAM_qt.Text)
            Dim M_Kadd As Decimal = Val(.txtBEAM_k.Text)

            ' Tính tải trọng phân bố 
            Dim M_q As Decimal = (M_H * M_B + (M_Ltuong - M_B) * M_Hts) * 2.5 * 1.1 / 1000000 + M_qstuong * M_Ltuong / 1000.0 + M_qt

            Dim M_Qmax As Decimal = 0
            Dim M_Mmax As Decimal = 0

            ' No selection, or a selection matching none of the three texts, leaves both M_Mmax
            ' and M_Qmax at 0.
            Select Case .cboBeamType.SelectedItem
                Case SYS_TEXT_BEAM_TYPE_01_NGAM
                    ' With q = 10 and L = 6000 this gives 10·6000²/12/1,000,000 = 30 and Qmax =
                    ' 10·6000/1000/2 = 30. The other cases divide by 8 and 2 instead, and the
                    ' third case drops the /2 from the shear.
                    M_Mmax = M_q * M_L ^ 2 / 12 / 1000000
                    M_Qmax = M_q * M_L / 1000.0 / 2

                Case SYS_TEXT_BEAM_TYPE_02_KHOP
                    M_Mmax = M_q * M_L ^ 2 / 8 / 1000000
                    M_Qmax = M_q * M_L / 1000.0 / 2

                Case SYS_TEXT_BEAM_TYPE_03_CONGXON
                    M_Mmax = M_q * M_L ^ 2 / 2 / 1000000
                    M_Qmax = M_q * M_L / 1000.0
            End Select

            'Gia tri mo men thiet ke
            M_Mmax = M_Mmax * M_Kadd

            ' Lengths are passed divided by 1000, with Ho = H − a, and strengths are multiplied by
            ' 100. The routine divides the strengths by 100 again only for Tinh_CiR.
            Dim STR_DIEN_TICH As STR_DIEN_TICH_THEP_DAM _
                    = Tinh_Thep_Doc_by_Ho_Ex(M_B / 1000, M_H / 1000 - M_a / 1000, M_macdinh / 1000 _
                                             , M_Mmax, SYS_MAT_Rb * 100, SYS_MAT_Rs * 100, SYS_MAT_Rsc * 100 _
                                             , Form1.chkTinhCotKep.Checked, Val(Form1.txtAh.Text))

            .txtBEAM_q_tong.Text = Math.Round(M_q, 3)
            .txtBEAM_Q.Text = Math.Round(M_Qmax, 3)
            .txtBEAM_Mmax.Text = Math.Round(M_Mmax, 3)

            ' Multiplying by 10000 turns the square of the /1000 unit into the square of the /10
            ' unit used for the percentage below.
            .txtBEAM_As.Text = Math.Round(STR_DIEN_TICH.A_As * 10000, 2)
            .txtBEAM_Asc.Text = Math.Round(STR_DIEN_TICH.B_Asc * 10000, 2)


            Dim tongAs_Asc As Decimal = Math.Round(STR_DIEN_TICH.A_As * 10000, 2) + Math.Round(STR_DIEN_TICH.B_Asc * 10000, 2)
            ' The percentage is (As + Asc) / (B/10 · (H − a)/10) · 100; for example, 8 cm² over
            ' 20·46 gives 0.87, inside the 0.3–0.9 band. B = 0 or H = a makes the divisor zero,
            ' and the Decimal division throws.
            Dim AA As Decimal = tongAs_Asc / (M_B / 10 * ((M_H - M_a) / 10))
            Dim str_DanhGia_HL_Thep As Decimal = Math.Round(AA * 100, 2)
            Dim str_KQ_Danh_gia_HL_Thep As String = ""

            If str_DanhGia_HL_Thep >= 0.3 And str_DanhGia_HL_Thep <= 0.9 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép phù hợp"
            ElseIf str_DanhGia_HL_Thep < 0.3 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép thấp"
            ElseIf str_DanhGia_HL_Thep > 0.9 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép cao"
            End If

            .lbl6.Text = "- Hàm lượng thép là: " & str_DanhGia_HL_Thep & " %"

        End With
    End Sub

    Public Sub Relist_MAT_Info()
        Dim grid As DataGridView = Form1.dataMAT_info
        With grid
            ' Resetting RowCount to 5 on each call makes repeated calls rewrite the same rows.
            .RowCount = 5

            .Item(0, 0).Value = 1
            .Item(1, 0).Value = "Cường độ chịu nén tính toán của Bê tông"
            .Item(2, 0).Value = SYS_MAT_Rb

            .Item(0, 1).Value = 2
            .Item(1, 1).Value = "Cường độ chịu kéo tính toán của Bê tông"
            .Item(2, 1).Value = SYS_MAT_Rbt

            .Item(0, 2).Value = 3
            .Item(1, 2).Value = "Mô dun đàn hồi của Bê tông"
            .Item(2, 2).Value = SYS_MAT_Eb

            .Item(0, 3).Value = 4
            .Item(1, 3).Value = "Cường độ chịu kéo tính toán của Cốt thép"
            .Item(2, 3).Value = SYS_MAT_Rs

            .Item(0, 4).Value = 5
            .Item(1, 4).Value = "Cường độ chịu nén tính toán của Cốt thép"
            .Item(2, 4).Value = SYS_MAT_Rsc
        End With
    End Sub

    ''' <summary>
    ''' It receives the raw constants: Omega = 0.85 − 0.008·0.017 ≈ 0.84986, and the result is ≈
    ''' 0.8497.
    ''' </summary>
    Public Function Tinh_CiR(ByVal Rb As Decimal, ByVal Rs As Decimal) As Decimal
        Dim Omega As Decimal = 0.85 - 0.008 * Rb
        Return Omega / (1 + (Rs / 400) * (1 - Omega / 1.1))
    End Function

    Public Structure STR_DIEN_TICH_THEP_DAM
        Public A_As As Decimal
        Public B_Asc As Decimal
    End Structure

    'B - Width of BEAM
    'Ho - Effective depth of beam
    'Aoc -   Depth from surface to centroid of compressive steel bar
    'M - Mmax moment
    'Rb & Rs - Compressive Strength of concrete. Compressive and tensile strength of steel bar
    'As & Asc - Tensile and compressive area required for steel.
    Public Function Tinh_Thep_Doc_by_Ho_Ex(ByVal B As Decimal, ByVal Ho As Decimal, ByVal Aoc As Decimal, ByVal M As Decimal _
                                            , ByVal Rb As Decimal, ByVal Rs As Decimal, ByVal Rsc As Decimal, isUseAh As Boolean _
                                            , ByVal Ah As Decimal) As STR_DIEN_TICH_THEP_DAM
        Dim AnfaR As Decimal
        '-----------------------------------------------------------
        ' UPDATE AnfaR
        '-----------------------------------------------------------
        AnfaR = Tinh_CiR(Rb / 100, Rs / 100)

        Dim AnfaRo As Decimal
        ' From 0.8497 this gives about 0.4887; a(1 − a/2) never exceeds 0.5.
        AnfaRo = AnfaR * (1 - 0.5 * AnfaR)

        If isUseAh = True Then
            ' Ah can only lower the limit. When Ah is larger, the computed value stays and is
            ' shown in the message. An empty txtAh gives 0, so Mouch is 0 and any positive moment
            ' takes the compressive-steel branch.
            AnfaRo = Math.Min(Ah, AnfaRo)
            If AnfaRo < Ah Then
                MsgBox("Giá trị định trước không hợp lý:" & vbLf & "AnfaR =" & Math.Round(AnfaRo, 3), MsgBoxStyle.Information, "Thong norlazo:")
            End If
        End If

        Dim Ag As Decimal = Aoc

        Dim Mouch As Decimal = AnfaRo * Rb * B * Ho ^ 2

        'B1: Tính As
        Dim As1, Asc1 As Decimal

        'Gan ket qua ket tinh va tra ket qua
        If M < Mouch Then
            Dim AnfaM As Decimal = (M / (Rb * B * Ho ^ 2))
            ' With M < Mouch, a positive Rb·B·Ho² and AnfaRo ≤ 0.5, AnfaM stays below 0.5, which
            ' keeps the square root real.
            Dim Csi As Decimal = (1 - (1 - 2 * AnfaM) ^ (1 / 2))
            Dim Gamv As Decimal = (1 - 0.5 * Csi)
            As1 = M / (Rs * Gamv * Ho)

            Asc1 = 0
            Return New STR_DIEN_TICH_THEP_DAM With {.A_As = As1, .B_Asc = Asc1}
        Else
            ' This inverts the AnfaRo formula: 0.4887 returns 0.8497, or a smaller ratio if Ah
            ' lowered AnfaRo. X is then AnfaR·Ho.
            AnfaR = (1 - (1 - 2 * AnfaRo) ^ (1 / 2))
            Dim X As Decimal = AnfaR * Ho

            ' The moment above Mouch goes to compressive steel on lever arm Ho − Aoc, and the
            ' division throws when that arm is zero. As then balances the concrete force against
            ' the compressive-steel force.
            Asc1 = (M - Mouch) / (Rsc * (Ho - Ag))
            As1 = (Rb * B * X + Rsc * Asc1) / Rs
            Return New STR_DIEN_TICH_THEP_DAM With {.A_As = As1, .B_Asc = Asc1}

        End If


    End Function

    ''' <summary>
    ''' This runs the same steel sizing and percentage as CAL_Beam_Type, but with the typed moment,
    ''' no support type and no M_Kadd. It shares chkTinhCotKep and txtAh with CAL_Beam_Type.
    ''' </summary>
    Public Sub CAL_Beam2_Type()
        With Form1
            'Đơn vị cm
            'Đơn vị cm2 cho diện tích thép dầm
            Dim B_LTT_B As Decimal = Val(.txtBeam2_B.Text)
            Dim B_LTT_H As Decimal = Val(.txtBeam2_H.Text)
            Dim B_LTT_a As Decimal = Val(.txtBeam2_Ao.Text)
            Dim B_LTT_Ac As Decimal = Val(.txtBeam2_Aoc.Text)

            Dim B_LTT_Mmax As Decimal = Val(.txtBeam2_M.Text)

            Dim STR_ReturnData As STR_DIEN_TICH_THEP_DAM = Tinh_Thep_Doc_by_Ho_Ex(B_LTT_B / 1000 _
                    , B_LTT_H / 1000 - B_LTT_a / 1000 _
                    , B_LTT_Ac / 1000 _
                    , B_LTT_Mmax _
                    , SYS_MAT_Rb * 100 _
                    , SYS_MAT_Rs * 100 _
                    , SYS_MAT_Rsc * 100 _
                    , Form1.chkTinhCotKep.Checked _
                    , Val(Form1.txtAh.Text))


            .txtBeam2_As.Text = Math.Round(STR_ReturnData.A_As * 10000, 2)
            .txtBeam2_Asc.Text = Math.Round(STR_ReturnData.B_Asc * 10000, 2)

            Dim tongAs_Asc As Decimal = Math.Round(STR_ReturnData.A_As * 10000, 2) + Math.Round(STR_ReturnData.B_Asc * 10000, 2)
            Dim AA As Decimal = tongAs_Asc / (B_LTT_B / 10 * ((B_LTT_H - B_LTT_a) / 10))
            Dim str_DanhGia_HL_Thep As Decimal = Math.Round(AA * 100, 2)
            Dim str_KQ_Danh_gia_HL_Thep As String = ""

            If str_DanhGia_HL_Thep >= 0.3 And str_DanhGia_HL_Thep <= 0.9 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép phù hợp"
            ElseIf str_DanhGia_HL_Thep < 0.3 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép thấp"
            ElseIf str_DanhGia_HL_Thep > 0.9 Then
                str_KQ_Danh_gia_HL_Thep = "Hàm lượng thép cao"
            End If

            .Label24.Text = "- Hàm lượng thép là: " & str_DanhGia_HL_Thep & " %"
        End With
    End Sub
#End Region

End Module
