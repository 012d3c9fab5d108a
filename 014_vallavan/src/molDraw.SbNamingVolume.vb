' Computes beam concrete volumes and fills the bar schedule for one beam section, using the
' module-level Beam_Section_Total_Info record. Each *_Shaped_Named routine that emits a row first
' advances the shared Bar_Label_Num and stores the new label on the matching bar or stirrup of
' Beam_Section_Total_Info. It then advances TK_Num and writes one TK_List row with shape code,
' diameter, count and leg lengths. SB_Bar_Main_Bottom_Shaped_Named resets the label counter to 1,
' so it must run before the other naming routines or labels will repeat. TK_Num is never reset
' here, so rows are appended after any already listed.
Option Explicit On
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw
    '====================================================================================================
    'DRAW BAR
    'Beam Section Bar
    '====================================================================================================


    Public Function Full_Beam_Concrete_Volumn() As Int32
        ' Sums clear length × height × width in metres over spans 1 to Span_Num, and returns the
        ' m3 total scaled by 1000. Support_List is read at indices 0 to Span_Num, so it needs one
        ' more entry than there are spans. Example: clear span 6000, section 300×600, slabs 120
        ' and 100 on both sides, with SYS_TK_Tru_BT_San set, gives 6 × 0.5 × 0.3 = 0.9 m3,
        ' returned as 900.
        Dim vl_Cons_Volumn_Per_Span As Decimal = 0
        Dim L_Clear, A, B, slab_H As Decimal

        For var_spantemp As Integer = 1 To Span_Num
            L_Clear = X_ClearSpan(var_spantemp) / 1000
            A = Span_List(var_spantemp).B_Section.A_B / 1000
            B = Span_List(var_spantemp).B_Section.B_H / 1000

            ' Slab thickness is reset for each span, so a span with no enabled slab subtracts
            ' nothing. With both sides enabled, the thinner slab is taken.
            slab_H = 0
            'CHON CHIEU DAY SAN
            If Span_List(var_spantemp).C_Slab.A_Left.A_Enable And Span_List(var_spantemp).C_Slab.B_Right.A_Enable Then
                slab_H = Math.Min(Span_List(var_spantemp).C_Slab.A_Left.B_Hf, Span_List(var_spantemp).C_Slab.B_Right.B_Hf) / 1000
            Else
                If Span_List(var_spantemp).C_Slab.A_Left.A_Enable Then
                    slab_H = Span_List(var_spantemp).C_Slab.A_Left.B_Hf / 1000
                Else
                    If Span_List(var_spantemp).C_Slab.B_Right.A_Enable Then
                        slab_H = Span_List(var_spantemp).C_Slab.B_Right.B_Hf / 1000
                    End If
                End If
            End If

            'KHONG TINH BT SAN TREN DAM
            If SYS_TK_Tru_BT_San Then B = B - slab_H

            ' A support of type 5 at either end of the span adds its section width to the length,
            ' so its concrete is counted with the beam. Other support types leave the clear span
            ' unchanged.
            If Support_List(var_spantemp - 1).A_Type = 5 Then L_Clear += Support_List(var_spantemp - 1).B_Section.A_B / 1000
            If Support_List(var_spantemp).A_Type = 5 Then L_Clear += Support_List(var_spantemp).B_Section.A_B / 1000

            vl_Cons_Volumn_Per_Span += L_Clear * B * A
        Next

        '###: UNIT: m3
        Return vl_Cons_Volumn_Per_Span * 1000

    End Function

    Public Function SB_Concrete_Volumn() As Int32
        Dim L_overall, A, B, slab_H As Decimal

        ' Works in millimetres and divides by 10^9 at the end. A slab side counts as present when
        ' its thickness is above zero, not by an enable flag. Example: length 6000, section
        ' 300×600, slabs 100 and 0, deduction on, gives 6000 × 300 × 500 / 10^9 = 0.9 m3, returned
        ' as 900.
        L_overall = Beam_Section_Total_Info.B_L
        A = Beam_Section_Total_Info.C_Section.A_B
        B = Beam_Section_Total_Info.C_Section.B_H
        slab_H = 0
        'CHON CHIEU DAY SAN
        If Beam_Section_Total_Info.D_Slab.A_Left.B_Hf > 0 And Beam_Section_Total_Info.D_Slab.B_Right.B_Hf > 0 Then
            slab_H = Math.Min(Beam_Section_Total_Info.D_Slab.A_Left.B_Hf, Beam_Section_Total_Info.D_Slab.B_Right.B_Hf)
        Else
            If Beam_Section_Total_Info.D_Slab.A_Left.B_Hf > 0 Then
                slab_H = Beam_Section_Total_Info.D_Slab.A_Left.B_Hf
            Else
                If Beam_Section_Total_Info.D_Slab.B_Right.B_Hf > 0 Then
                    slab_H = Beam_Section_Total_Info.D_Slab.B_Right.B_Hf
                End If
            End If
        End If
        'KHONG TINH BT SAN TREN DAM
        If SYS_TK_Tru_BT_San Then B = B - slab_H

        '###: UNIT: m3
        Dim tg_Concrete2 As Decimal = L_overall * A * B / 10 ^ 9
        ' Scaling by 1000 before the conversion to Int32 keeps three decimals of the m3 value.
        ' Without it, the value would be rounded to a whole cubic metre.
        Return tg_Concrete2 * 1000
    End Function


    Public Sub SB_Bar_Main_Bottom_Shaped_Named()
        ' Restarting the label counter at 1 makes the bottom main bar the first mark of the
        ' section.
        Bar_Label_Num = 1
        Dim tgBeam As Beam_Section_Info = Beam_Section_Total_Info

        Beam_Section_Total_Info.F_Bar_Main_Bottom.A_Label = Bar_Label_Num

        Dim tg_fi As Int32 = tgBeam.F_Bar_Main_Bottom.B_Fi
        TK_Num += 1
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .C_Type = 1
            .D_Fi = tg_fi
            .E_SL = tgBeam.F_Bar_Main_Bottom.C_Quantity
            ' Straight bar running the full beam length less cover at both ends: 6000 − 2 × 25 =
            ' 5950 with cover 25.
            .G_L2 = (tgBeam.B_L - 2 * SYS_Bar_Ao)
        End With
    End Sub


    Public Sub SB_Bar_Add_Bottom_Shaped_Named()

        Dim tgBeam As Beam_Section_Info = Beam_Section_Total_Info
        Dim tg_Bar_SSB As Bar_Main_Info = tgBeam.I_Bar_Add_Bottom_K

        ' Additional bottom bars get a label and a schedule row only when some are specified;
        ' otherwise neither counter moves.
        If tg_Bar_SSB.C_Quantity > 0 Then
            Bar_Label_Num += 1
            Beam_Section_Total_Info.I_Bar_Add_Bottom_K.A_Label = Bar_Label_Num
            Dim tg_fi As Int32 = tg_Bar_SSB.B_Fi
            TK_Num += 1
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 1
                .D_Fi = tg_fi
                .E_SL = tg_Bar_SSB.C_Quantity
                .G_L2 = tgBeam.B_L - 2 * SYS_Bar_Ao
            End With
        End If
    End Sub

    Public Sub SB_Bar_Main_Top_Shaped_Named()
        Bar_Label_Num += 1
        Dim tgBeam As Beam_Section_Info = Beam_Section_Total_Info

        Beam_Section_Total_Info.E_Bar_Main_Top.A_Label = Bar_Label_Num

        Dim tg_fi As Int32 = tgBeam.E_Bar_Main_Top.B_Fi
        TK_Num += 1
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            ' Shape 8 has two equal end legs, each the section height less both covers (600 − 50 =
            ' 550 for cover 25), on a run of beam length less both covers.
            .C_Type = 8
            .D_Fi = tg_fi
            .E_SL = tgBeam.E_Bar_Main_Top.C_Quantity
            .F_L1 = tgBeam.C_Section.B_H - 2 * SYS_Bar_Ao
            .G_L2 = tgBeam.B_L - 2 * SYS_Bar_Ao
            .H_L3 = .F_L1
        End With

    End Sub

    Public Sub SB_Bar_Add_Top_Shaped_Named()
        Dim len As Decimal

        Dim tg_Bar_PTL_M As Bar_Main_Info = Beam_Section_Total_Info.G_Bar_Add_Top_M
        Dim tgBar_PTL_M_nho As Bar_Main_Info = Beam_Section_Total_Info.H_Bar_Add_Top_K
        Dim tgBeam As Beam_Section_Info = Beam_Section_Total_Info

        ' The G additional top bars are listed only for a section with A_SectionNum 2. The
        ' specified count is doubled, and each bar runs Round_50 of a third of the length (6000
        ' gives 2000 before rounding).
        If tg_Bar_PTL_M.C_Quantity > 0 And Beam_Section_Total_Info.A_SectionNum = 2 Then
            Bar_Label_Num += 1
            Beam_Section_Total_Info.G_Bar_Add_Top_M.A_Label = Bar_Label_Num

            Dim tg_fi As Int32 = tg_Bar_PTL_M.B_Fi
            TK_Num += 1
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 5
                .D_Fi = tg_Bar_PTL_M.B_Fi
                .E_SL = tg_Bar_PTL_M.C_Quantity * 2
                .F_L1 = tgBeam.C_Section.B_H - 2 * SYS_Bar_Ao
                .G_L2 = Round_50(tgBeam.B_L / 3)
            End With
        End If

        If tgBar_PTL_M_nho.C_Quantity > 0 Then
            Bar_Label_Num += 1
            Beam_Section_Total_Info.H_Bar_Add_Top_K.A_Label = Bar_Label_Num

            Dim tg_fi As Int32 = tgBar_PTL_M_nho.B_Fi

            Dim len_conti As Decimal = SYS_Bar_Lod_Top

            ' H bars drop to a quarter of the length whenever the G bars have any quantity, even
            ' when A_SectionNum kept the G row out; otherwise they take a third. For 6000 that is
            ' 1500 or 2000 before Round_50.
            If tg_Bar_PTL_M.C_Quantity > 0 Then
                len = Round_50(tgBeam.B_L / 4)
            Else
                len = Round_50(tgBeam.B_L / 3)
            End If

            TK_Num += 1
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 5
                .D_Fi = tgBar_PTL_M_nho.B_Fi
                .E_SL = tgBar_PTL_M_nho.C_Quantity * 2
                .F_L1 = tgBeam.C_Section.B_H - 2 * SYS_Bar_Ao
                .G_L2 = len
            End With
        End If
    End Sub

    Public Sub SB_Bar_Top_Typical_Shaped_Named()
        Dim tg_CGC_ID As Int32 = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim tg_bartruyenBK As Bar_Capacity_Info = Bar_Capacity(tg_CGC_ID)
        Dim tg_Bar_PTL_M As Bar_Main_Info = Beam_Section_Total_Info.G_Bar_Add_Top_M
        ' Typical top bars are added only for capacity IDs 3 and 4, and only under the same
        ' condition that lists the G additional top bars.
        If tg_CGC_ID = 3 Or tg_CGC_ID = 4 Then
            If tg_Bar_PTL_M.C_Quantity > 0 And Beam_Section_Total_Info.A_SectionNum = 2 Then
                Bar_Label_Num += 1
                Beam_Section_Total_Info.K_Bar_Top_Typical.A_Label = Bar_Label_Num

                TK_Num += 1
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 1
                    .D_Fi = SYS_Bar_Typical_Top_Fi
                    .E_SL = 2
                    ' Length is the middle stretch left between two end bars of Round_50(B_L/3),
                    ' plus SYS_Bar_Typical_Top_Len at each end. Length 6000 with a 300 extension
                    ' gives 6000 − 4000 + 600 = 2600.
                    .G_L2 = (Beam_Section_Total_Info.B_L - 2 * Round_50(Beam_Section_Total_Info.B_L / 3)) + 2 * SYS_Bar_Typical_Top_Len
                End With
            End If
        End If
    End Sub

    Public Sub SB_Stirrup_Shaped_Named()
        Dim num As Int32
        Dim b, h As Decimal

        b = Beam_Section_Total_Info.C_Section.A_B
        h = Beam_Section_Total_Info.C_Section.B_H

        Dim tg_CGC_ID As Int32 = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim tg_bartruyenBK As Bar_Capacity_Info = Bar_Capacity(tg_CGC_ID)

        Dim tg_Stirrup As Stirrup_Info = Beam_Section_Total_Info.M_Stirrup
        Dim overall_len As Decimal = Beam_Section_Total_Info.B_L

        Bar_Label_Num += 1
        Beam_Section_Total_Info.M_Stirrup.A_Label = Bar_Label_Num

        Dim L1 As Decimal
        Dim Lon_hang As Decimal = h - 2 * SYS_Bar_Ao
        Dim L2 As Decimal
        Dim y As Decimal = Get_M(tg_Stirrup.B_Fi)

        ' One-section beams space stirrups at D_A1 over the whole length. Otherwise each outer
        ' quarter uses D_A1 and the middle half uses E_A2. Example: 6000 with spacings 100 and 200
        ' gives 15 × 2 + 15 = 45.
        If Beam_Section_Total_Info.A_SectionNum = 1 Then
            num = CType(Math.Round(overall_len / tg_Stirrup.D_A1), Int32)
        Else
            num = CType(Math.Round(CType(overall_len * 0.25, Double) / CType(tg_Stirrup.D_A1, Double)) * 2 + Math.Round(CType(overall_len * 0.5, Double) / CType(tg_Stirrup.E_A2, Double)), Int32)
        End If
        ' L1 and L2 are fractions of the width inside both covers, plus 20, passed through
        ' Round_10. IDs without a case, including 0 and 5, leave both at zero. Example: b 300,
        ' covers 25 and 10, ID 3 gives 230 × 2/3 + 20 ≈ 173.3 before rounding.
        Select Case tg_CGC_ID
            Case 3
                L1 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 2 / 3 + 20)
                L2 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 2 / 3 + 20)
            Case 4
                L1 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 3 / 4 + 20)
                L2 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 2 / 4 + 20)
            Case 6
                L1 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 3 / 5 + 20)
                L2 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) / 5 + 20)
            Case 7
                L1 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 4 / 6 + 20)
                L2 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 2 / 6 + 20)
            Case 8
                L1 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 5 / 8 + 20)
                L2 = Round_10((b - 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao2) * 2 / 8 + 20)
        End Select

        ' Stirrup type 1 doubles the count and keeps the narrow L1. Every other type replaces L1
        ' with the full width, b less both covers.
        If tg_Stirrup.F_Type_ID = 1 Then
            num = 2 * num
        Else
            L1 = b - 2 * SYS_Bar_Ao
        End If
        TK_Num += 1
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .D_Fi = tg_Stirrup.B_Fi
            .E_SL = num
            .M_M = y

            ' Capacity ID 0 gets shape 3 with only the height leg. Any other ID gets shape 13 with
            ' width L1 and height leg h − 2 × SYS_Bar_Ao.
            If tg_CGC_ID = 0 Then
                .C_Type = 3
                .G_L2 = Lon_hang
            Else
                .C_Type = 13
                .F_L1 = L1
                .G_L2 = Lon_hang
            End If
        End With

        y = Get_M(SYS_STIRRUP_SUB_Fi)
        ' Sub-stirrups are one per SYS_STIRRUP_SUB_A spacing, truncated, plus one: 6000 at 200
        ' gives 31.
        num = Int(overall_len / SYS_STIRRUP_SUB_A) + 1

        ' Only stirrup types 2, 3 and 4 add a sub-stirrup row and label. Types 2 and 3 reuse the
        ' L2 width from the capacity case. Type 4 needs a non-zero capacity ID and doubles its
        ' count unless the ID is 5.
        Select Case tg_Stirrup.F_Type_ID
            Case 2
                Bar_Label_Num += 1
                Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                TK_Num += 1
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 13
                    .D_Fi = SYS_STIRRUP_SUB_Fi
                    .E_SL = num
                    .F_L1 = L2
                    .G_L2 = Lon_hang
                    .M_M = y
                End With
            Case 3
                Bar_Label_Num += 1
                Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                TK_Num += 1
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 12
                    .D_Fi = SYS_STIRRUP_SUB_Fi
                    .E_SL = num
                    .F_L1 = L2
                    .G_L2 = Lon_hang
                    .M_M = y
                End With
            Case 4
                If tg_CGC_ID <> 0 Then
                    Bar_Label_Num += 1
                    Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                    TK_Num += 1
                    With TK_List(TK_Num)
                        .A_Symbol = 2
                        .B_Name = Bar_Label_Num
                        .C_Type = 3
                        .D_Fi = SYS_STIRRUP_SUB_Fi
                        If tg_CGC_ID = 5 Then
                            .E_SL = num
                        Else
                            .E_SL = 2 * num
                        End If
                        .G_L2 = Lon_hang
                        .M_M = y
                    End With
                End If
        End Select
    End Sub

    Public Sub SB_Bar_Mid_Typical_Shaped_Named()
        Dim b, h As Decimal
        b = Beam_Section_Total_Info.C_Section.A_B
        h = Beam_Section_Total_Info.C_Section.B_H
        Dim overall_len As Decimal = Beam_Section_Total_Info.B_L

        ' Sections under 700 deep get no mid-height bars or ties, and use no labels.
        If h < 700 Then
            Exit Sub
        End If

        Dim num As Int32 = Bar_Mid_Typical_Num(h)

        Bar_Label_Num += 1
        Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label = Bar_Label_Num
        TK_Num += 1

        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .C_Type = 1
            .D_Fi = SYS_Bar_Typical_Mid_Fi
            ' The row count is twice Bar_Mid_Typical_Num(h), and each bar runs the beam length
            ' less 100.
            .E_SL = 2 * num
            .G_L2 = (overall_len - 100)
        End With

        TK_Num += 1
        Bar_Label_Num += 1
        Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label = Bar_Label_Num
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .C_Type = 3
            .D_Fi = SYS_Bar_Typical_Mid_Stirrup_Fi
            ' Ties repeat at each SYS_Bar_Typical_Mid_Stirrup_A along the length, plus one, for
            ' each of the num rows: 6000 at 400 gives 16 per row.
            .E_SL = num * (Int(overall_len / SYS_Bar_Typical_Mid_Stirrup_A) + 1)
            .G_L2 = b - 2 * SYS_Bar_Ao
            .M_M = Get_M(SYS_Bar_Typical_Mid_Stirrup_Fi)
        End With
    End Sub


    Public Sub SB_CONKE_Shaped_Named()
        Dim rebarIsExisted As Boolean = False
        Dim QuantityConke As Int32
        Dim overall_len As Decimal = Beam_Section_Total_Info.B_L
        Dim b As Decimal = Beam_Section_Total_Info.C_Section.A_B
        ' CONKE pieces are counted only for additional K bars with more than two bars. Top bars
        ' use three times the SYS_CONKE_A1 spacing and bottom bars the plain spacing, and the two
        ' counts add. Example: 6000 with spacing 1000 gives 3 + 7 = 10.
        If Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity > 2 Then
            QuantityConke = Int(overall_len / (3 * SYS_CONKE_A1)) + 1
            rebarIsExisted = True
        End If

        If Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity > 2 Then
            QuantityConke = QuantityConke + Int(overall_len / SYS_CONKE_A1) + 1
            rebarIsExisted = True
        End If

        If rebarIsExisted = True Then
            Bar_Label_Num += 1
            Beam_Section_Total_Info.P_CONKE.A_Label = Bar_Label_Num
            TK_Num += 1
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 1
                .D_Fi = SYS_CONKE_Fi
                .E_SL = QuantityConke
                ' Each piece spans the section width less both covers: 300 − 50 = 250 for cover
                ' 25.
                .G_L2 = b - 2 * SYS_Bar_Ao
            End With
        End If
    End Sub

End Module
