' Computes the drawn shape of each top main bar. For every entry in molSYS_VAR.Bar_Main_Top_List
' it reads the start node snode, the end node enode and the diameter B_Fi, then fills F_Shape
' using node positions from XL_Node, XR_Node and X_Node, depths and heights from Span_List and
' Support_List, and anchorage multiples from the SYS_Bar_* settings. When SYS_CACH_TINH_NEO is 2,
' both ends are bent down to the span bottoms. Otherwise the left end is shaped first, setting
' A_Type to 1 (straight) or 2 (bent), and a bent right end then adds 1 to A_Type. Each bar is
' copied out, shaped and stored back at the same index, so the span, support and rebar lists must
' be filled before this runs.
Partial Module molDraw
    Public Sub Bar_Main_Top_Shaped()
        '-------------------------
        Dim num_bar, bar_i As Integer
        ' snode and enode are late-bound Objects, as is fi_ below, so expressions such as snode +
        ' 1, snode = 0 and lo * fi_ are resolved at run time from whatever numeric values the bar
        ' record holds.
        Dim snode, enode As Object
        Dim XL1, XR1, dY As Decimal
        Dim Bar_Ent As molSYS_TYPE.Bar_Main_Info
        Dim lo, lov, lod As Integer
        Dim base_, fi_ As Object
        Dim H_, Dis As Decimal
        Dim sect_a As Decimal
        Dim bar_Cut_Type, bar_Cut_Type_R As Integer
        ' Bars are indexed from 1 to Bar_Main_Top_Num. A count of zero or less skips the loop and
        ' leaves the list untouched.
        num_bar = molSYS_VAR.Bar_Main_Top_Num
        'Thep_Dinh_Tren:B,fi,soluong,snode,enode,L1,L2 '     
        For bar_i = 1 To num_bar
            ' The loop works on the local Bar_Ent, and it is assigned back into the list at the
            ' bottom of the loop, so every change to F_Shape reaches the list through that final
            ' assignment.
            Bar_Ent = molSYS_VAR.Bar_Main_Top_List(bar_i)
            '====================================================
            With Bar_Ent
                fi_ = .B_Fi
                base_ = .C_Quantity
                snode = .D_SNode
                enode = .E_ENode
                '----------------------------- 
                dY = molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - molSYS_VAR.SYS_Bar_Ao1
                ' D_Y1 is set for every bar, whatever the anchorage method or support types.
                .F_Shape.D_Y1 = dY
                'Bar Offset
                lo = 0
                ' Method 2 ignores the support types and the width tests entirely and bends both
                ' ends down to the bottoms of their spans.
                If molSYS_VAR.SYS_CACH_TINH_NEO = 2 Then
                    '-----------------------------
                    With .F_Shape
                        ' A_Type 3 is the same value the other method reaches when both of its
                        ' ends bend.
                        .A_Type = 3
                        ' Both horizontal ends sit one SYS_Bar_Ao1 inside the outer faces, XL_Node
                        ' of the start node and XR_Node of the end node. Xt1 and Xt2 below repeat
                        ' this with SYS_Bar_Ao instead.
                        .B_X1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                        .C_X2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                        ' The tips are the span depth D_Dy minus the section height B_H, raised by
                        ' 2 × SYS_Bar_Ao1. Y2 uses the start span snode + 1 and Y3 uses the end
                        ' span enode. For example, D_Dy 0, B_H 500 and Ao1 25 give a tip at −450.
                        .E_Y2 = molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - molSYS_VAR.Span_List(snode + 1).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                        .F_Y3 = molSYS_VAR.Span_List(enode).B_Section.D_Dy - molSYS_VAR.Span_List(enode).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                        '-----------------------------
                        .G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                        .H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                        ' The leg lengths are the section height less three SYS_Bar_Ao. For
                        ' example, B_H 500 with Ao 25 gives 425.
                        .I_L1 = molSYS_VAR.Span_List(snode + 1).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                        .J_L2 = molSYS_VAR.Span_List(enode).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                    End With
                Else
                    ' The extra SYS_Bar_Lo_Add applies to the left end only when the start-node
                    ' top rebar record of span snode + 1 has E_k above zero. Each case below then
                    ' adds the support's own multiple on top of it.
                    If molSYS_VAR.Rebar_List(snode + 1).A_SNode.A_Top.E_k > 0 Then lo = molSYS_VAR.SYS_Bar_Lo_Add
                    '====================================================
                    If Check_Can_Extend_Top_LeftNode(snode) = False Then
                        Select Case molSYS_VAR.Support_List(snode).A_Type
                            Case 1
                                ' lo now holds the full anchorage multiple of the bar diameter, so
                                ' lo × fi_ is the straight length the bar needs inside the
                                ' support.
                                lo = molSYS_VAR.SYS_Bar_Loc_Top + lo
                                sect_a = molSYS_VAR.Support_List(snode).B_Section.A_B
                                ' Straight anchorage fits when the support width A_B holds lo ×
                                ' fi_ plus SYS_Bar_Ao1. With lo 30, fi_ 20 and Ao1 25, a 700 wide
                                ' support passes (700 ≥ 625) and a 400 wide one does not.
                                If sect_a >= lo * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    ' The start is measured back from the support's right face, so
                                    ' the bar reaches exactly lo × fi_ into the support. In the
                                    ' example that is XR_Node − 600. A_Type 1 marks a straight
                                    ' left end.
                                    XL1 = XR_Node(snode) - lo * fi_
                                    .F_Shape.A_Type = 1
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.G_Xt1 = XL1
                                Else
                                    ' Otherwise the bar runs to the far face, XL_Node + Ao1, and
                                    ' the missing anchorage becomes a downward leg. Dis is the
                                    ' shortfall lo × fi_ − sect_a plus cover, passed through
                                    ' Round_50. In the 400 wide example that shortfall is 600 −
                                    ' 400 + 25 = 225 before rounding.
                                    Dis = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type = 2
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.E_Y2 = dY - Dis
                                    .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                    ' I_L1 uses the same shortfall with SYS_Bar_Ao in place of
                                    ' SYS_Bar_Ao1, so the leg length and the drop Dis differ
                                    ' whenever the two covers differ.
                                    .F_Shape.I_L1 = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 2
                                ' Type 2 repeats case 1 step for step but uses the multiple
                                ' SYS_Bar_Lov_Top.
                                lov = molSYS_VAR.SYS_Bar_Lov_Top + lo
                                sect_a = molSYS_VAR.Support_List(snode).B_Section.A_B
                                If sect_a >= lov * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XL1 = XR_Node(snode) - lov * fi_
                                    .F_Shape.A_Type = 1
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.G_Xt1 = XL1
                                Else
                                    Dis = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type = 2
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.E_Y2 = dY - Dis
                                    .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.I_L1 = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 3
                                ' Type 3 uses SYS_Bar_Lov_Top like type 2, but its bend is limited
                                ' by the depth available below.
                                lov = molSYS_VAR.SYS_Bar_Lov_Top + lo
                                sect_a = molSYS_VAR.Support_List(snode).B_Section.A_B
                                If sect_a >= lov * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XL1 = XR_Node(snode) - lov * fi_
                                    .F_Shape.A_Type = 1
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.G_Xt1 = XL1
                                Else
                                    XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                    Dis = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    ' The drop is capped at the support's B_H − D_Dy plus the
                                    ' start span's D_Dy, less 2 × SYS_Bar_Ao1. For example,
                                    ' support B_H 600, both D_Dy 0 and Ao1 25 give a cap of 550,
                                    ' so a Dis of 700 is cut to 550.
                                    If Dis > molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                        Dis = molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                                    End If
                                    '-----------------------------
                                    .F_Shape.A_Type = 2
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.E_Y2 = dY - Dis
                                    .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                    ' The leg takes the smaller of the rounded shortfall and the
                                    ' same cap computed with SYS_Bar_Ao, matching the clamp
                                    ' applied to Dis.
                                    .F_Shape.I_L1 = Math.Min(Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao), molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 4
                                ' Type 4 repeats type 3's capped bend with SYS_Bar_Lod_Top as the
                                ' multiple.
                                lod = molSYS_VAR.SYS_Bar_Lod_Top + lo
                                sect_a = molSYS_VAR.Support_List(snode).B_Section.A_B
                                If sect_a >= lod * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XL1 = XR_Node(snode) - lod * fi_
                                    .F_Shape.A_Type = 1
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.G_Xt1 = XL1
                                Else
                                    XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                    Dis = Round_50(lod * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    If Dis > molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                        Dis = molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                                    End If
                                    '-----------------------------
                                    .F_Shape.A_Type = 2
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.E_Y2 = dY - Dis
                                    .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.I_L1 = Math.Min(Round_50(lod * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao), molSYS_VAR.Support_List(snode).B_Section.B_H - molSYS_VAR.Support_List(snode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 5
                                '-----------------------------
                                XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                ' Type 5 always bends the left end, with no width test and no use
                                ' of lo. The bar runs to XL_Node + Ao1 and drops to the start
                                ' span's D_Dy − B_H + 2 × Ao1, the same geometry as method 2.
                                H_ = molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - molSYS_VAR.Span_List(snode + 1).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                '---------------------------------
                                .F_Shape.A_Type = 2
                                .F_Shape.B_X1 = XL1
                                .F_Shape.E_Y2 = H_
                                .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                .F_Shape.I_L1 = molSYS_VAR.Span_List(snode + 1).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                            Case 6
                                '-----------------------------
                                XL1 = X_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                H_ = molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - molSYS_VAR.Span_List(snode + 1).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                '---------------------------------
                                .F_Shape.A_Type = 2
                                .F_Shape.B_X1 = XL1
                                .F_Shape.E_Y2 = H_
                                .F_Shape.G_Xt1 = X_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                .F_Shape.I_L1 = molSYS_VAR.Span_List(snode + 1).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                            Case 7
                                'Giong nhu truong hop 1 chi khac gia tri ceil(Bar_Loc_Top * fi)
                                lo = molSYS_VAR.SYS_Bar_Loc_Top + lo
                                sect_a = molSYS_VAR.Support_List(snode).B_Section.A_B
                                ' At node 0, type 7 always bends, and the added lo is not used.
                                ' The tip goes SYS_Bar_Loc_Top × B_Fi below the start span's D_Dy
                                ' − B_H. The leg is B_H plus that length less SYS_Bar_Ao; for
                                ' example, B_H 500, Loc_Top 30, B_Fi 20 and Ao 25 give 1075. Other
                                ' nodes take the case 1 path.
                                If snode = 0 Then
                                    XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                    .F_Shape.A_Type = 2
                                    .F_Shape.B_X1 = XL1
                                    .F_Shape.E_Y2 = molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - molSYS_VAR.Span_List(snode + 1).B_Section.B_H - molSYS_VAR.SYS_Bar_Loc_Top * .B_Fi
                                    .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.I_L1 = molSYS_VAR.Span_List(snode + 1).B_Section.B_H + molSYS_VAR.SYS_Bar_Loc_Top * .B_Fi - molSYS_VAR.SYS_Bar_Ao
                                Else
                                    If sect_a >= lo * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                        XL1 = XR_Node(snode) - lo * fi_
                                        .F_Shape.A_Type = 1
                                        .F_Shape.B_X1 = XL1
                                        .F_Shape.G_Xt1 = XL1
                                    Else
                                        Dis = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                        XL1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao1
                                        '-----------------------------
                                        .F_Shape.A_Type = 2
                                        .F_Shape.B_X1 = XL1
                                        .F_Shape.E_Y2 = dY - Dis
                                        .F_Shape.G_Xt1 = XL_Node(snode) + molSYS_VAR.SYS_Bar_Ao
                                        .F_Shape.I_L1 = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                    End If
                                End If
                        End Select
                    Else
                        ' When the bar can run on past the start node, the left end is always
                        ' straight. Types 1 and 7, 2 and 4 pick the same multiples as the cases
                        ' above, each added to lo.
                        Select Case molSYS_VAR.Support_List(snode).A_Type
                            Case 1, 7
                                bar_Cut_Type = lo + molSYS_VAR.SYS_Bar_Loc_Top
                            Case 2
                                bar_Cut_Type = lo + molSYS_VAR.SYS_Bar_Lov_Top
                            Case 4
                                bar_Cut_Type = lo + molSYS_VAR.SYS_Bar_Lod_Top
                        End Select
                        ' The start is placed like the straight branches above: bar_Cut_Type × fi_
                        ' back from the support's right face, with A_Type 1.
                        XL1 = XR_Node(snode) - bar_Cut_Type * fi_
                        '---------------------------------
                        .F_Shape.A_Type = 1
                        .F_Shape.B_X1 = XL1
                        .F_Shape.G_Xt1 = XL1
                    End If
                    '====================================================
                    '===================================================================================
                    '-----------------------------
                    If molSYS_VAR.Rebar_List(enode).C_ENode.A_Top.E_k = 0 Then
                        lo = 0
                    Else
                        lo = molSYS_VAR.SYS_Bar_Lo_Add
                    End If
                    '-----------------------------
                    '-----------------------------
                    If Check_Can_Extend_Top_RightNode(enode) = False Then
                        Select Case molSYS_VAR.Support_List(enode).A_Type
                            Case 1
                                lo = molSYS_VAR.SYS_Bar_Loc_Top + lo
                                sect_a = molSYS_VAR.Support_List(enode).B_Section.A_B
                                If sect_a >= lo * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    ' A straight right end reaches lo × fi_ into the support past
                                    ' its left face. For example, lo 30 and fi_ 20 give XL_Node +
                                    ' 600.
                                    XR1 = XL_Node(enode) + lo * fi_
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.H_Xt2 = XR1
                                Else
                                    Dis = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type += 1
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.F_Y3 = dY - Dis
                                    .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.J_L2 = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 2
                                ' Type 2 on the right uses SYS_Bar_Lov_Top with the same width
                                ' test as type 1.
                                lov = molSYS_VAR.SYS_Bar_Lov_Top + lo
                                sect_a = molSYS_VAR.Support_List(enode).B_Section.A_B
                                If sect_a >= lov * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XR1 = XL_Node(enode) + lov * fi_
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.H_Xt2 = XR1
                                Else
                                    Dis = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type += 1
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.F_Y3 = dY - Dis
                                    .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.J_L2 = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 3
                                lov = molSYS_VAR.SYS_Bar_Lov_Top + lo
                                sect_a = molSYS_VAR.Support_List(enode).B_Section.A_B
                                If sect_a >= lov * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XR1 = XL_Node(enode) + lov * fi_
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.H_Xt2 = XR1
                                Else
                                    Dis = Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    ' The cap uses the start span's D_Dy, span snode + 1, as the
                                    ' drop starts from dY, against the end support's depth.
                                    If Dis > molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                        Dis = molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                                    End If
                                    XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type += 1
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.F_Y3 = dY - Dis
                                    .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.J_L2 = Math.Min(Round_50(lov * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao), molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 4
                                ' Type 4 on the right repeats type 3's capped bend with
                                ' SYS_Bar_Lod_Top.
                                lod = molSYS_VAR.SYS_Bar_Lod_Top + lo
                                sect_a = molSYS_VAR.Support_List(enode).B_Section.A_B
                                If sect_a >= lod * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                    XR1 = XL_Node(enode) + lod * fi_
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.H_Xt2 = XR1
                                Else
                                    Dis = Round_50(lod * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                    If Dis > molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1 Then
                                        Dis = molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao1
                                    End If
                                    XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                    '-----------------------------
                                    .F_Shape.A_Type += 1
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.F_Y3 = dY - Dis
                                    .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.J_L2 = Math.Min(Round_50(lod * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao), molSYS_VAR.Support_List(enode).B_Section.B_H - molSYS_VAR.Support_List(enode).B_Section.D_Dy + molSYS_VAR.Span_List(snode + 1).B_Section.D_Dy - 2 * molSYS_VAR.SYS_Bar_Ao)
                                End If
                            Case 5
                                XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                ' Unlike the capped cases, type 5 on the right takes its depth and
                                ' height from the end span enode, not the start span.
                                H_ = molSYS_VAR.Span_List(enode).B_Section.D_Dy - molSYS_VAR.Span_List(enode).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                '-----------------------------
                                .F_Shape.A_Type += 1
                                .F_Shape.C_X2 = XR1
                                .F_Shape.F_Y3 = H_
                                .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                .F_Shape.J_L2 = molSYS_VAR.Span_List(enode).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                            Case 6
                                ' Type 6 on the right measures from X_Node of the end node instead
                                ' of XR_Node.
                                XR1 = X_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                H_ = molSYS_VAR.Span_List(enode).B_Section.D_Dy - molSYS_VAR.Span_List(enode).B_Section.B_H + 2 * molSYS_VAR.SYS_Bar_Ao1
                                '-----------------------------
                                .F_Shape.A_Type += 1
                                .F_Shape.C_X2 = XR1
                                .F_Shape.F_Y3 = H_
                                .F_Shape.H_Xt2 = X_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                .F_Shape.J_L2 = molSYS_VAR.Span_List(enode).B_Section.B_H - 3 * molSYS_VAR.SYS_Bar_Ao
                            Case 7
                                lo = molSYS_VAR.SYS_Bar_Loc_Top + lo
                                sect_a = molSYS_VAR.Support_List(enode).B_Section.A_B
                                ' At the last node, where enode equals Span_Num, type 7 always
                                ' bends, mirroring the node 0 case on the left with the end span's
                                ' section. Other nodes follow the type 1 rules.
                                If enode = molSYS_VAR.Span_Num Then
                                    XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                    .F_Shape.A_Type += 1
                                    .F_Shape.C_X2 = XR1
                                    .F_Shape.F_Y3 = molSYS_VAR.Span_List(enode).B_Section.D_Dy - molSYS_VAR.Span_List(enode).B_Section.B_H - molSYS_VAR.SYS_Bar_Loc_Top * .B_Fi
                                    .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                    .F_Shape.J_L2 = molSYS_VAR.Span_List(enode).B_Section.B_H + molSYS_VAR.SYS_Bar_Loc_Top * .B_Fi - molSYS_VAR.SYS_Bar_Ao
                                Else
                                    If sect_a >= lo * fi_ + molSYS_VAR.SYS_Bar_Ao1 Then
                                        XR1 = XL_Node(enode) + lo * fi_
                                        .F_Shape.C_X2 = XR1
                                        .F_Shape.H_Xt2 = XR1
                                    Else
                                        Dis = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao1)
                                        XR1 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao1
                                        '-----------------------------
                                        .F_Shape.A_Type += 1
                                        .F_Shape.C_X2 = XR1
                                        .F_Shape.F_Y3 = dY - Dis
                                        .F_Shape.H_Xt2 = XR_Node(enode) - molSYS_VAR.SYS_Bar_Ao
                                        .F_Shape.J_L2 = Round_50(lo * fi_ - sect_a + molSYS_VAR.SYS_Bar_Ao)
                                    End If
                                End If
                        End Select
                    Else
                        ' When the bar can run on past the end node, the right end is always
                        ' straight: lo plus the type's multiple, times fi_, beyond XL_Node, with
                        ' A_Type left unchanged.
                        Select Case molSYS_VAR.Support_List(enode).A_Type
                            Case 1, 7
                                bar_Cut_Type_R = lo + molSYS_VAR.SYS_Bar_Loc_Top
                            Case 2
                                bar_Cut_Type_R = lo + molSYS_VAR.SYS_Bar_Lov_Top
                            Case 4
                                bar_Cut_Type_R = lo + molSYS_VAR.SYS_Bar_Lod_Top
                        End Select
                        XR1 = XL_Node(enode) + bar_Cut_Type_R * fi_
                        '-----------------------------
                        .F_Shape.C_X2 = XR1
                        .F_Shape.H_Xt2 = XR1
                    End If
                    '====================================================
                End If
                '===============================================
            End With
            '===========================================
            molSYS_VAR.Bar_Main_Top_List(bar_i) = Bar_Ent
        Next
        '==================================================================================   
    End Sub
End Module
