' Computes beam concrete volumes and builds the bar schedule rows for the beam held in
' Beam_Section_Total_Info. Full_Beam_Concrete_Volumn works span by span over Span_List and
' Support_List; SB_Concrete_Volumn uses the single section record instead. Each SB_*_Shaped_Named
' sub appends rows by first incrementing the shared TK_Num and then filling TK_List(TK_Num), and
' it writes the new Bar_Label_Num back into the matching bar group so drawing labels match
' schedule names. SB_Bar_Main_Bottom_Shaped_Named resets Bar_Label_Num to 1 while the others only
' increment it, so it must run before the rest.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Math
Imports System.Convert
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports acAppIdPtr = Autodesk.AutoCAD.Runtime.HostApplicationServices

Partial Module molDraw
    ''' <summary>
    ''' Adds l·h·b for spans 1 to Span_Num, with each dimension divided by 1000, then scales the sum
    ''' by 1000 into an integer. Example: clear span 6000, b 200, h 400 gives 6 × 0.4 × 0.2 = 0.48,
    ''' which returns 480. Support_List is read at Span − 1 and Span, so it needs entries from 0 to
    ''' Span_Num.
    ''' </summary>
    Public Function Full_Beam_Concrete_Volumn() As Integer
        Dim Ket_Qua As Decimal = 0
        For Span As Integer = 1 To Span_Num
            'get hl
            Dim l As Decimal = X_ClearSpan(Span) / 1000
            'get b
            Dim b As Decimal = (Span_List(Span).B_Section.A_B) / 1000
            'get h
            Dim h As Decimal = (Span_List(Span).B_Section.B_H) / 1000
            'get hf
            Dim hf As Decimal = 0
            ' Uses the thinner slab when both sides are enabled, the enabled side when only one
            ' is, and leaves hf at 0 when neither is.
            If Span_List(Span).C_Slab.A_Left.A_Enable And Span_List(Span).C_Slab.B_Right.A_Enable Then
                hf = Min(Span_List(Span).C_Slab.A_Left.B_Hf, Span_List(Span).C_Slab.B_Right.B_Hf) / 1000
            Else
                If Span_List(Span).C_Slab.A_Left.A_Enable Then
                    hf = Span_List(Span).C_Slab.A_Left.B_Hf / 1000
                Else
                    If Span_List(Span).C_Slab.B_Right.A_Enable Then
                        hf = Span_List(Span).C_Slab.B_Right.B_Hf / 1000
                    End If
                End If
            End If

            If SYS_TK_Tru_BT_San Then    'tru khoi be tong san
                h -= hf
            End If

            ' A console support on either side of the span lengthens it by that support's section
            ' width.
            If Support_List(Span - 1).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then
                l += (Support_List(Span - 1).B_Section.A_B / 1000)
            End If
            If Support_List(Span).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then
                l += (Support_List(Span).B_Section.A_B / 1000)
            End If
            Ket_Qua += (l * h * b)
        Next
        ' Convert.ToInt32 on a Decimal rounds to the nearest integer, with ties going to the even
        ' value.
        Full_Beam_Concrete_Volumn = ToInt32(Ket_Qua * 1000)
    End Function

    ''' <summary>
    ''' Uses undivided dimensions, so the product is divided by 10^9 before the ×1000 scaling.
    ''' Example: L 6000, b 200, h 400 gives 480,000,000 / 10^9 = 0.48, which returns 480, the same
    ''' scale as Full_Beam_Concrete_Volumn.
    ''' </summary>
    Public Function SB_Concrete_Volumn() As Integer
        'find information
        Dim l As Decimal = Beam_Section_Total_Info.B_L
        Dim b As Decimal = Beam_Section_Total_Info.C_Section.A_B
        Dim h As Decimal = Beam_Section_Total_Info.C_Section.B_H
        'get hf
        Dim hf As Decimal = 0
        ' Unlike the span version, a slab side counts here when its thickness is positive, not
        ' when an enable flag is set.
        If Beam_Section_Total_Info.D_Slab.A_Left.B_Hf > 0 And Beam_Section_Total_Info.D_Slab.B_Right.B_Hf > 0 Then
            hf = Min(Beam_Section_Total_Info.D_Slab.A_Left.B_Hf, Beam_Section_Total_Info.D_Slab.B_Right.B_Hf)
        Else
            If Beam_Section_Total_Info.D_Slab.A_Left.B_Hf > 0 Then
                hf = Beam_Section_Total_Info.D_Slab.A_Left.B_Hf
            Else
                If Beam_Section_Total_Info.D_Slab.B_Right.B_Hf > 0 Then
                    hf = Beam_Section_Total_Info.D_Slab.B_Right.B_Hf
                End If
            End If
        End If
        'convert
        If SYS_TK_Tru_BT_San Then   'tru khoi be tong san
            h -= hf
        End If
        'caculate volumn
        Dim Ket_Qua As Decimal = CDbl((l * b * h)) / 10 ^ 9
        SB_Concrete_Volumn = ToInt32(Ket_Qua * 1000)
    End Function

    ''' <summary>
    ''' Starts numbering at 1 and adds one straight row (C_Type 1) for the main bottom bars.
    ''' </summary>
    Public Sub SB_Bar_Main_Bottom_Shaped_Named()
        Bar_Label_Num = 1
        Beam_Section_Total_Info.F_Bar_Main_Bottom.A_Label = Bar_Label_Num
        With Beam_Section_Total_Info
            'chi xet Fibdu chi xet 1 cap moi gia tri
            Dim fi As Integer = .F_Bar_Main_Bottom.B_Fi
            'them 1
            TK_Num += 1
            'set rieeng
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 1
                .D_Fi = fi
                .E_SL = Beam_Section_Total_Info.F_Bar_Main_Bottom.C_Quantity
                ' Beam length less cover at both ends. Example: L 6000, SYS_Bar_Ao 25 gives 5950.
                .G_L2 = ToInt32(Beam_Section_Total_Info.B_L - SYS_Bar_Ao * 2)
            End With
        End With

    End Sub
    Public Sub SB_Bar_Add_Bottom_Shaped_Named()
        'Neu lon hon 0 xet bubbeem
        With Beam_Section_Total_Info
            ' With no bars, no label number and no row are used.
            If .I_Bar_Add_Bottom_K.C_Quantity > 0 Then
                Bar_Label_Num += 1
                Beam_Section_Total_Info.I_Bar_Add_Bottom_K.A_Label = Bar_Label_Num
                'chi xet Fibdu chi xet 1 cap moi gia tri
                Dim fi As Integer = .I_Bar_Add_Bottom_K.B_Fi
                'them 1
                TK_Num += 1
                'set rieeng
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 1
                    .D_Fi = fi
                    .E_SL = Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity
                    .G_L2 = ToInt32(Beam_Section_Total_Info.B_L - SYS_Bar_Ao * 2)
                End With
            End If

        End With

    End Sub
    ''' <summary>
    ''' Adds one C_Type 8 row whose two end legs both equal the section height less two covers.
    ''' </summary>
    Public Sub SB_Bar_Main_Top_Shaped_Named()
        Bar_Label_Num += 1
        Beam_Section_Total_Info.E_Bar_Main_Top.A_Label = Bar_Label_Num
        With Beam_Section_Total_Info
            'chi xet Fibdu chi xet 1 cap moi gia tri
            Dim fi As Integer = .E_Bar_Main_Top.B_Fi
            'them 1
            TK_Num += 1
            'set rieeng
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 8
                .D_Fi = fi
                .E_SL = Beam_Section_Total_Info.E_Bar_Main_Top.C_Quantity
                .F_L1 = ToInt32(Beam_Section_Total_Info.C_Section.B_H - SYS_Bar_Ao * 2)
                .G_L2 = ToInt32(Beam_Section_Total_Info.B_L - SYS_Bar_Ao * 2)
                ' H_L3 copies F_L1 after F_L1 is set inside the same With block, so both legs are
                ' equal.
                .H_L3 = .F_L1
            End With
        End With

    End Sub
    Public Sub SB_Bar_Add_Top_Shaped_Named()
        'Neu lon hon 0 xet bubbeem
        With Beam_Section_Total_Info
            ' M bars are scheduled only for a two-section beam; otherwise they get no label or
            ' row.
            If (.G_Bar_Add_Top_M.C_Quantity > 0 And Beam_Section_Total_Info.A_SectionNum = 2) Then
                Bar_Label_Num += 1
                Beam_Section_Total_Info.G_Bar_Add_Top_M.A_Label = Bar_Label_Num
                'chi xet Fibdu chi xet 1 cap moi gia tri
                'them 1
                TK_Num += 1
                'set rieeng
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 5
                    .D_Fi = Beam_Section_Total_Info.G_Bar_Add_Top_M.B_Fi
                    ' The quantity is doubled, and the length is Round_50 of one third of the beam
                    ' length.
                    .E_SL = Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity * 2
                    .F_L1 = ToInt32(Beam_Section_Total_Info.C_Section.B_H - SYS_Bar_Ao * 2)
                    .G_L2 = Round_50(Beam_Section_Total_Info.B_L / 3)
                End With
            End If
            ' K top bars are scheduled whenever their quantity is positive, whatever the section
            ' count.
            If .H_Bar_Add_Top_K.C_Quantity > 0 Then
                Bar_Label_Num += 1
                Beam_Section_Total_Info.H_Bar_Add_Top_K.A_Label = Bar_Label_Num
                'chi xet Fibdu chi xet 1 cap moi gia tri
                Dim tord As Decimal

                ' The length drops to a quarter of the beam when M bars are scheduled, which
                ' needs two sections.
                If (.G_Bar_Add_Top_M.C_Quantity > 0 And .A_SectionNum = 2) Then
                    ' Example: L 6000 passes 1500 to Round_50 here, against 2000 in the other
                    ' branch.
                    tord = Round_50(.B_L / 4)
                Else
                    tord = Round_50(.B_L / 3)
                End If

                'them 1
                TK_Num += 1
                'set rieeng
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 5
                    .D_Fi = Beam_Section_Total_Info.H_Bar_Add_Top_K.B_Fi
                    .E_SL = Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity * 2
                    .F_L1 = ToInt32(Beam_Section_Total_Info.C_Section.B_H - SYS_Bar_Ao * 2)
                    .G_L2 = ToInt32(tord)
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds a pair of top typical bars only for bar capacity IDs 3 or 4, when M top bars exist on a
    ''' two-section beam.
    ''' </summary>
    Public Sub SB_Bar_Top_Typical_Shaped_Named()
        Dim barType As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim thep As Bar_Capacity_Info = Bar_Capacity(barType)
        With Beam_Section_Total_Info.G_Bar_Add_Top_M
            If (barType = 3 Or barType = 4) _
                    AndAlso (.C_Quantity > 0 And Beam_Section_Total_Info.A_SectionNum = 2) Then
                Bar_Label_Num += 1
                Beam_Section_Total_Info.K_Bar_Top_Typical.A_Label = Bar_Label_Num
                TK_Num += 1
                'set rieeng
                With TK_List(TK_Num)
                    .A_Symbol = 2
                    .B_Name = Bar_Label_Num
                    .C_Type = 1
                    .D_Fi = SYS_Bar_Typical_Top_Fi
                    .E_SL = 2
                    ' Spans the middle left between the two Round_50(L/3) end zones and adds
                    ' SYS_Bar_Typical_Top_Len at each end. Example: L 6000 gives 6000 − 2·R +
                    ' 2·SYS_Bar_Typical_Top_Len, where R is Round_50(2000).
                    .G_L2 = ToInt32(Beam_Section_Total_Info.B_L - 2 * Round_50(Beam_Section_Total_Info.B_L / 3) + 2 * SYS_Bar_Typical_Top_Len)
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Schedules the main stirrups and then, depending on M_Stirrup.F_Type_ID, one row of sub
    ''' stirrups.
    ''' </summary>
    Public Sub SB_Stirrup_Shaped_Named()
        Dim b As Decimal = Beam_Section_Total_Info.C_Section.A_B
        Dim h As Decimal = Beam_Section_Total_Info.C_Section.B_H
        Dim barType As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim thep As Bar_Capacity_Info = Bar_Capacity(barType)
        With Beam_Section_Total_Info.M_Stirrup
            Dim L As Decimal = Beam_Section_Total_Info.B_L
            Bar_Label_Num += 1
            Beam_Section_Total_Info.M_Stirrup.A_Label = Bar_Label_Num
            Dim A As Decimal
            ' Stirrup leg height is the section height less two covers, and it is shared by the
            ' main row and the sub row.
            Dim H_Hook As Decimal = h - 2 * SYS_Bar_Ao
            Dim HoC As Decimal
            Dim M As Decimal = Get_M(.B_Fi)
            Dim Num As Integer
            'So luong
            If (Beam_Section_Total_Info.A_SectionNum = 1) Then
                ' A one-section beam uses a single spacing D_A1 over the whole length.
                Num = ToInt32(L / .D_A1)
            Else
                ' A two-section beam uses spacing D_A1 over the quarter-length zone at each end
                ' and E_A2 over the middle half. Example: L 6000, D_A1 100, E_A2 200 gives
                ' Round(15)·2 + Round(15) = 45.
                Num = Math.Round(CDbl(L) * 0.25 / CDbl(.D_A1)) * 2 + Math.Round(CDbl(L) * 0.5 / CDbl(.E_A2))
            End If
            ' A and HoC are fractions of the clear width b − 2·SYS_Bar_Ao1 − 2·SYS_Bar_Ao2, plus
            ' 20, passed to Round_10. Example: b 300, Ao1 25, Ao2 10 gives a width of 230, and
            ' case 3 gives 230·2/3 + 20 ≈ 173.3 before rounding. Capacity IDs with no case leave
            ' both values at 0.
            Select Case barType
                Case 3
                    A = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 2 / 3 + 20)
                    HoC = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 2 / 3 + 20)
                Case 4
                    A = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 3 / 4 + 20)
                    HoC = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 2 / 4 + 20)
                Case 6
                    A = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 3 / 5 + 20)
                    HoC = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) / 5 + 20)
                Case 7
                    A = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 4 / 6 + 20)
                    HoC = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 2 / 6 + 20)
                Case 8
                    A = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 5 / 8 + 20)
                    HoC = Round_10(((b - 2 * SYS_Bar_Ao1) - 2 * SYS_Bar_Ao2) * 2 / 8 + 20)
            End Select

            ' Type 1 doubles the stirrup count. Any other type overrides A with the full inner
            ' width b − 2·SYS_Bar_Ao, whatever the case above chose.
            If .F_Type_ID = 1 Then
                Num = Num * 2
            Else
                A = (b - 2 * SYS_Bar_Ao)
            End If

            TK_Num += 1
            'set rieeng
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .D_Fi = Beam_Section_Total_Info.M_Stirrup.B_Fi
                .E_SL = Num
                .M_M = ToInt32(M)
                'Dai duoi
                If barType = 0 Then
                    .C_Type = 3
                    .G_L2 = ToInt32(H_Hook)
                Else
                    .C_Type = 13
                    .F_L1 = ToInt32(A) 'T1
                    .G_L2 = ToInt32(H_Hook)
                End If
            End With

            'Tinh Tay
            M = Get_M(SYS_STIRRUP_SUB_Fi)
            ' Sub stirrups are counted at a fixed spacing along the whole length. Example: L 6000,
            ' SYS_STIRRUP_SUB_A 200 gives Int(30) + 1 = 31.
            Num = ToInt32(Int(L / SYS_STIRRUP_SUB_A) + 1)
            ' Types 2 and 3 add a C_Type 13 or C_Type 12 row of width HoC. Type 4 adds a straight
            ' C_Type 3 row only when the capacity ID is not 0. Any other type adds no sub row and
            ' leaves H_Sub_Label unchanged.
            Select Case .F_Type_ID
                Case 2
                    Bar_Label_Num += 1
                    Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                    TK_Num += 1
                    'set rieeng
                    With TK_List(TK_Num)
                        .A_Symbol = 2
                        .B_Name = Bar_Label_Num
                        .C_Type = 13
                        .D_Fi = SYS_STIRRUP_SUB_Fi
                        .E_SL = Num
                        .F_L1 = ToInt32(HoC)
                        .G_L2 = ToInt32(H_Hook)
                        .M_M = ToInt32(M)
                    End With
                Case 3
                    Bar_Label_Num += 1
                    Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                    TK_Num += 1
                    'set rieeng
                    With TK_List(TK_Num)
                        .A_Symbol = 2
                        .B_Name = Bar_Label_Num
                        .C_Type = 12
                        .D_Fi = SYS_STIRRUP_SUB_Fi
                        .E_SL = Num
                        .F_L1 = ToInt32(HoC)
                        .G_L2 = ToInt32(H_Hook)
                        .M_M = ToInt32(M)
                    End With
                Case 4
                    If (barType <> 0) Then
                        Bar_Label_Num += 1
                        Beam_Section_Total_Info.M_Stirrup.H_Sub_Label = Bar_Label_Num
                        TK_Num += 1
                        'set rieeng
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = Bar_Label_Num
                            .C_Type = 3
                            .D_Fi = SYS_STIRRUP_SUB_Fi
                            ' Capacity ID 5 keeps the count; the other nonzero IDs double it.
                            If barType = 5 Then
                                .E_SL = Num
                            Else
                                .E_SL = Num * 2
                            End If

                            .G_L2 = ToInt32(H_Hook)
                            .M_M = ToInt32(M)
                        End With
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Schedules the middle side bars and their link stirrups only for sections taller than
    ''' SYS_Bar_Typical_Mid_H. Bar_Mid_Typical_Num(h) gives the bar count per side.
    ''' </summary>
    Public Sub SB_Bar_Mid_Typical_Shaped_Named()

        Dim b As Decimal = Beam_Section_Total_Info.C_Section.A_B
        Dim h As Decimal = Beam_Section_Total_Info.C_Section.B_H
        Dim L As Decimal = Beam_Section_Total_Info.B_L
        If (h <= SYS_Bar_Typical_Mid_H) Then
            Exit Sub
        End If

        Dim num As Integer = Bar_Mid_Typical_Num(h)
        Bar_Label_Num += 1
        Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label = Bar_Label_Num
        TK_Num += 1
        'set rieeng
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .C_Type = 1
            .D_Fi = SYS_Bar_Typical_Mid_Fi
            ' One set on each face of the section, each bar 100 shorter than the beam.
            .E_SL = 2 * num
            .G_L2 = ToInt32(L - 100)
        End With
        TK_Num += 1
        Bar_Label_Num += 1
        Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label = Bar_Label_Num
        'set rieeng
        With TK_List(TK_Num)
            .A_Symbol = 2
            .B_Name = Bar_Label_Num
            .C_Type = 3
            .D_Fi = SYS_Bar_Typical_Mid_Stirrup_Fi
            ' The link count is Int(L / spacing) + 1 for each side-bar level, for example 3 levels
            ' × (Int(6000/500) + 1) = 39.
            .E_SL = num * (Int(L / SYS_Bar_Typical_Mid_Stirrup_A) + 1)
            .G_L2 = ToInt32(b - 2 * SYS_Bar_Ao)
            .M_M = Get_M(SYS_Bar_Typical_Mid_Stirrup_Fi)
        End With
    End Sub

    ''' <summary>
    ''' Adds one straight row of C_Type 1 bars when either K top or K bottom bars number more than
    ''' two. num starts at 0, so the two counts add up.
    ''' </summary>
    Public Sub SB_CONKE_Shaped_Named()
        Dim lineAdded As Boolean = False
        Dim num As Integer
        Dim L As Decimal = Beam_Section_Total_Info.B_L
        Dim b As Decimal = Beam_Section_Total_Info.C_Section.A_B
        With Beam_Section_Total_Info
            If (.H_Bar_Add_Top_K.C_Quantity > 2) Then
                ' Top K bars use three times SYS_CONKE_A1 as their spacing. Example: L 6000, A1
                ' 1000 gives 3 here and 7 for the bottom, 10 in total.
                num = ToInt32(Int(L / (3 * SYS_CONKE_A1)) + 1)
                lineAdded = True
            End If
            If (.I_Bar_Add_Bottom_K.C_Quantity > 2) Then
                num = ToInt32(num + Int(L / (SYS_CONKE_A1)) + 1)
                lineAdded = True
            End If
        End With
        If (lineAdded) Then
            Bar_Label_Num += 1
            Beam_Section_Total_Info.P_CONKE.A_Label = Bar_Label_Num
            TK_Num += 1
            'set rieeng
            With TK_List(TK_Num)
                .A_Symbol = 2
                .B_Name = Bar_Label_Num
                .C_Type = 1
                .D_Fi = SYS_CONKE_Fi
                .E_SL = num
                ' Each bar spans the section width less two covers.
                .G_L2 = ToInt32(b - 2 * SYS_Bar_Ao)
            End With
        End If
    End Sub
End Module
