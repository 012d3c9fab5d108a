' Computes the drawing geometry of each top main bar of a continuous beam and stores it in the
' bar's F_Shape. For every bar it reads the start and end node indices and takes the bar's top
' level from the span to the right of the start node. When SYS_CACH_TINH_NEO is 2, both ends turn
' down to the span bottoms. Otherwise each end is settled separately: it is either a straight end
' placed a multiple of fi from a node face, or an end that turns down at the outer node face,
' chosen from the support type and width. The left end is settled before the right because the
' right end adds to the A_Type the left end wrote. Positions come from XL_Node, XR_Node and
' X_Node, sizes from Span_List and Support_List, and offsets and multipliers from the shared SYS_
' settings.
Imports Autodesk
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Partial Module molDraw

#Region "Thanh giang tren"
    ''' <summary>
    ''' Walks Bar_Main_Top_List from index 1 to Bar_Main_Top_Num, so the list is read 1-based. The
    ''' shape fields are fully rewritten only for the branches and support types handled below; any
    ''' other field keeps its previous value.
    ''' </summary>
    Public Sub Bar_Main_Top_Shaped()
        Dim top_num As Integer
        top_num = Bar_Main_Top_Num
        Dim i As Integer
        Dim B_x1 As Decimal
        Dim B_y1 As Decimal
        Dim B_x2 As Decimal
        Dim B_y2 As Decimal
        For i = 1 To top_num
            Dim bar_info As Bar_Main_Info
            bar_info = Bar_Main_Top_List(i)
            ' Declared without As, so these are Object and the arithmetic on fi below is
            ' late-bound. fi scales every length multiplier in the code that follows.
            Dim fi, quantity, s_node, e_node
            fi = bar_info.B_Fi
            quantity = bar_info.C_Quantity
            s_node = bar_info.D_SNode
            e_node = bar_info.E_ENode
            ' Top level of the bar: the D_Dy of Span_List(s_node + 1) less SYS_Bar_Ao1. It is
            ' stored before the branch, so both modes share it, and every turned-down end's drop
            ' is measured from it. Throughout, Span_List(s_node + 1) is paired with the start node
            ' and Span_List(e_node) with the end node.
            B_y1 = Span_List(s_node + 1).B_Section.D_Dy - SYS_Bar_Ao1
            bar_info.F_Shape.D_Y1 = B_y1
            ' add_fi raises the length multiplier by SYS_Bar_Lo_Add when the relevant end's E_k is
            ' positive. It is set here for the left end and recomputed later for the right end.
            Dim add_fi As Integer = 0
            ' In mode 2 the supports are not consulted. The shape is type 3, with both ends turned
            ' down at the outer faces of the start and end nodes.
            If SYS_CACH_TINH_NEO = 2 Then
                With bar_info.F_Shape
                    .A_Type = 3
                    .B_X1 = XL_Node(s_node) + SYS_Bar_Ao1
                    .C_X2 = XR_Node(e_node) - SYS_Bar_Ao1
                    ' The leg end is the span bottom (D_Dy - B_H) raised by twice SYS_Bar_Ao1. For
                    ' example, D_Dy 0, B_H 500 and Ao1 25 give -450, while B_y1 is -25.
                    .E_Y2 = Span_List(s_node + 1).B_Section.D_Dy - Span_List(s_node + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                    .F_Y3 = Span_List(e_node).B_Section.D_Dy - Span_List(e_node).B_Section.B_H + 2 * SYS_Bar_Ao1
                    .G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                    .H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                    ' L1 and L2 come from the same section heights but subtract three SYS_Bar_Ao
                    ' instead of using Ao1. They therefore need not equal Y1 minus Y2.
                    .I_L1 = Span_List(s_node + 1).B_Section.B_H - 3 * SYS_Bar_Ao
                    .J_L2 = Span_List(e_node).B_Section.B_H - 3 * SYS_Bar_Ao
                End With
            Else
                ' The left end's extra multiplier is read from the start side (A_SNode) of the
                ' rebar entry at s_node + 1. The right end reads C_ENode at e_node.
                If Rebar_List(s_node + 1).A_SNode.A_Top.E_k > 0 Then
                    add_fi = SYS_Bar_Lo_Add
                End If
                ' When the bar cannot run past the start node, its left end depends on
                ' Support_List(s_node).A_Type. A type outside 1 to 7 matches no Case, leaving X1
                ' and A_Type as they were.
                If Check_Can_Extend_Top_LeftNode(s_node) = False Then
                    Select Case Support_List(s_node).A_Type
                        Case 1
                            Dim B_loc_top As Integer
                            B_loc_top = SYS_Bar_Loc_Top + add_fi
                            Dim hd As Decimal
                            hd = Support_List(s_node).B_Section.A_B
                            ' Straight if the support width hd holds the multiplier times fi plus
                            ' Ao1. Example with multiplier 30, fi 20 and Ao1 25: the threshold is
                            ' 625. With hd 700, X1 = XR_Node - 600. With hd 400, the bar turns
                            ' down at XL_Node + 25, and Round_50 receives 600 - 400 + 25 = 225,
                            ' the part of the length that did not fit across the width.
                            If hd >= (B_loc_top * fi + SYS_Bar_Ao1) Then
                                B_x1 = XR_Node(s_node) - B_loc_top * fi
                                ' A_Type 1 marks a straight left end; G_Xt1 simply copies X1.
                                bar_info.F_Shape.A_Type = 1
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.G_Xt1 = B_x1
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao1)
                                B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                bar_info.F_Shape.A_Type = 2
                                bar_info.F_Shape.B_X1 = B_x1
                                ' E_Y2 lowers B_y1 by the rounded drop. I_L1 repeats the same
                                ' expression with SYS_Bar_Ao in place of SYS_Bar_Ao1, so the leg
                                ' length and the drop can differ.
                                bar_info.F_Shape.E_Y2 = B_y1 - B_x
                                bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                bar_info.F_Shape.I_L1 = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao)
                            End If
                        ' Same test and outcomes as type 1, but the multiplier is SYS_Bar_Lov_Top.
                        Case 2
                            Dim B_lov As Integer
                            B_lov = SYS_Bar_Lov_Top + add_fi
                            Dim hv As Decimal
                            hv = Support_List(s_node).B_Section.A_B
                            If hv >= (B_lov * fi + SYS_Bar_Ao1) Then
                                B_x1 = XR_Node(s_node) - B_lov * fi
                                bar_info.F_Shape.A_Type = 1
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.G_Xt1 = B_x1
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_lov * fi - hv + SYS_Bar_Ao1)
                                B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                bar_info.F_Shape.A_Type = 2
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.E_Y2 = B_y1 - B_x
                                bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                bar_info.F_Shape.I_L1 = Round_50(B_lov * fi - hv + SYS_Bar_Ao)
                            End If
                        ' Uses SYS_Bar_Lov_Top like type 2, but when the end turns down, the drop
                        ' is capped by the support's section.
                        Case 3
                            Dim B_bxt As Integer
                            B_bxt = SYS_Bar_Lov_Top + add_fi
                            Dim b_xt As Decimal
                            b_xt = Support_List(s_node).B_Section.A_B
                            If b_xt >= (B_bxt * fi + SYS_Bar_Ao1) Then
                                B_x1 = XR_Node(s_node) - B_bxt * fi
                                bar_info.F_Shape.A_Type = 1
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.G_Xt1 = B_x1
                            Else
                                B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                Dim B_x As Decimal
                                B_x = Round_50(B_bxt * fi - b_xt + SYS_Bar_Ao1)
                                ' The cap is the support's B_H minus its D_Dy, plus the start
                                ' span's D_Dy, minus 2 * Ao1. Example: support B_H 600 and D_Dy 0,
                                ' span D_Dy 0, Ao1 25 give a limit of 550. A drop of 800 from
                                ' Round_50 would be cut to 550.
                                If B_x > Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 Then
                                    B_x = Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                                End If
                                bar_info.F_Shape.A_Type = 2
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.E_Y2 = B_y1 - B_x
                                bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                ' Math.Min applies the matching cap to I_L1, using SYS_Bar_Ao
                                ' instead of Ao1.
                                bar_info.F_Shape.I_L1 = Math.Min(Round_50(B_bxt * fi - b_xt + SYS_Bar_Ao), Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao)
                            End If
                        ' Same as type 3 except that the multiplier is SYS_Bar_Lod_Top.
                        Case 4
                            Dim B_bxd As Integer
                            B_bxd = SYS_Bar_Lod_Top + add_fi
                            Dim b_xd As Decimal
                            b_xd = Support_List(s_node).B_Section.A_B
                            If b_xd >= (B_bxd * fi + SYS_Bar_Ao1) Then
                                B_x1 = XR_Node(s_node) - B_bxd * fi
                                bar_info.F_Shape.A_Type = 1
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.G_Xt1 = B_x1
                            Else
                                B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                Dim B_x As Decimal
                                B_x = Round_50(B_bxd * fi - b_xd + SYS_Bar_Ao1)
                                If B_x > Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 Then
                                    B_x = Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                                End If
                                bar_info.F_Shape.A_Type = 2
                                bar_info.F_Shape.B_X1 = B_x1
                                bar_info.F_Shape.E_Y2 = B_y1 - B_x
                                bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                bar_info.F_Shape.I_L1 = Math.Min(Round_50(B_bxd * fi - b_xd + SYS_Bar_Ao), Support_List(s_node).B_Section.B_H - Support_List(s_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao)
                            End If
                        ' No width test: the end always turns down at XL_Node + Ao1 to the start
                        ' span bottom plus 2 * Ao1. This is the same left end as in mode 2.
                        Case 5
                            B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                            B_y2 = Span_List(s_node + 1).B_Section.D_Dy - Span_List(s_node + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                            bar_info.F_Shape.A_Type = 2
                            bar_info.F_Shape.B_X1 = B_x1
                            bar_info.F_Shape.E_Y2 = B_y2
                            bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                            bar_info.F_Shape.I_L1 = Span_List(s_node + 1).B_Section.B_H - 3 * SYS_Bar_Ao
                        ' Like type 5, but measured from X_Node(s_node) instead of XL_Node.
                        Case 6
                            B_x1 = X_Node(s_node) + SYS_Bar_Ao1
                            B_y2 = Span_List(s_node + 1).B_Section.D_Dy - Span_List(s_node + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                            bar_info.F_Shape.A_Type = 2
                            bar_info.F_Shape.B_X1 = B_x1
                            bar_info.F_Shape.E_Y2 = B_y2
                            bar_info.F_Shape.G_Xt1 = X_Node(s_node) + SYS_Bar_Ao
                            bar_info.F_Shape.I_L1 = Span_List(s_node + 1).B_Section.B_H - 3 * SYS_Bar_Ao
                        Case 7
                            Dim B_loc_top As Integer
                            B_loc_top = SYS_Bar_Loc_Top + add_fi
                            Dim hd As Decimal
                            hd = Support_List(s_node).B_Section.A_B
                            ' At the first node (s_node 0), type 7 always turns down; at any other
                            ' node it follows the type 1 rules.
                            If s_node = 0 Then
                                B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                bar_info.F_Shape.A_Type = 2
                                bar_info.F_Shape.B_X1 = B_x1
                                ' The leg ends below the span bottom by SYS_Bar_Loc_Top * B_Fi,
                                ' without add_fi. Example: B_H 500, multiplier 30, fi 20 put E_Y2
                                ' at D_Dy - 1100, and I_L1 becomes 500 + 600 - Ao.
                                bar_info.F_Shape.E_Y2 = Span_List(s_node + 1).B_Section.D_Dy - Span_List(s_node + 1).B_Section.B_H - SYS_Bar_Loc_Top * bar_info.B_Fi
                                bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                bar_info.F_Shape.I_L1 = Span_List(s_node + 1).B_Section.B_H + SYS_Bar_Loc_Top * bar_info.B_Fi - SYS_Bar_Ao

                            Else
                                If hd >= (B_loc_top * fi + SYS_Bar_Ao1) Then
                                    B_x1 = XR_Node(s_node) - B_loc_top * fi
                                    bar_info.F_Shape.A_Type = 1
                                    bar_info.F_Shape.B_X1 = B_x1
                                    bar_info.F_Shape.G_Xt1 = B_x1
                                Else
                                    Dim B_x As Decimal
                                    B_x = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao1)
                                    B_x1 = XL_Node(s_node) + SYS_Bar_Ao1
                                    bar_info.F_Shape.A_Type = 2
                                    bar_info.F_Shape.B_X1 = B_x1
                                    bar_info.F_Shape.E_Y2 = B_y1 - B_x
                                    bar_info.F_Shape.G_Xt1 = XL_Node(s_node) + SYS_Bar_Ao
                                    bar_info.F_Shape.I_L1 = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao)
                                End If
                            End If

                    End Select
                Else
                    ' When the bar may continue past the start node, its left end is always
                    ' straight at XR_Node(s_node) minus a multiple of fi. Types 3, 5 and 6 match
                    ' no Case, so add_fi_loca stays 0 and X1 falls exactly on XR_Node(s_node).
                    Dim add_fi_loca As Integer
                    Select Case Support_List(s_node).A_Type
                        Case 1, 7
                            add_fi_loca = add_fi + SYS_Bar_Loc_Top
                        Case 2
                            add_fi_loca = add_fi + SYS_Bar_Lov_Top
                        Case 4
                            add_fi_loca = add_fi + SYS_Bar_Lod_Top
                    End Select
                    B_x1 = XR_Node(s_node) - add_fi_loca * fi
                    bar_info.F_Shape.A_Type = 1
                    bar_info.F_Shape.B_X1 = B_x1
                    bar_info.F_Shape.G_Xt1 = B_x1
                End If
                ' add_fi is reset here so that the left end's value does not carry over to the
                ' right end.
                If Rebar_List(e_node).C_ENode.A_Top.E_k = 0 Then
                    add_fi = 0
                Else
                    add_fi = SYS_Bar_Lo_Add
                End If
                ' The right end mirrors the left. Straight ends are measured rightward from
                ' XL_Node(e_node) and leave A_Type as the left end wrote it. Turned ends sit at
                ' XR_Node(e_node) - Ao1 and add 1 to A_Type, so A_Type ends as 1 plus the number
                ' of turned ends for the handled types.
                If Check_Can_Extend_Top_RightNode(e_node) = False Then
                    Select Case Support_List(e_node).A_Type
                        Case 1
                            Dim B_loc_top As Integer
                            B_loc_top = SYS_Bar_Loc_Top + add_fi
                            Dim hd As Decimal
                            hd = Support_List(e_node).B_Section.A_B
                            If hd >= (B_loc_top * fi + SYS_Bar_Ao1) Then
                                ' Example: multiplier 30, fi 20 give X2 = XL_Node(e_node) + 600,
                                ' with H_Xt2 equal to it.
                                B_x2 = XL_Node(e_node) + B_loc_top * fi
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.H_Xt2 = B_x2
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao1)
                                B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                                bar_info.F_Shape.A_Type += 1
                                bar_info.F_Shape.C_X2 = B_x2
                                ' The right drop is also measured from B_y1, since the bar runs
                                ' level from the start span's top.
                                bar_info.F_Shape.F_Y3 = B_y1 - B_x
                                bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                bar_info.F_Shape.J_L2 = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao)
                            End If
                        ' Same as the right-end type 1 rule, but the multiplier is
                        ' SYS_Bar_Lov_Top.
                        Case 2
                            Dim B_lov As Integer
                            B_lov = SYS_Bar_Lov_Top + add_fi
                            Dim hv As Decimal
                            hv = Support_List(e_node).B_Section.A_B
                            If hv >= (B_lov * fi + SYS_Bar_Ao1) Then
                                B_x2 = XL_Node(e_node) + B_lov * fi
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.H_Xt2 = B_x2
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_lov * fi - hv + SYS_Bar_Ao1)
                                B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                                bar_info.F_Shape.A_Type += 1
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.F_Y3 = B_y1 - B_x
                                bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                bar_info.F_Shape.J_L2 = Round_50(B_lov * fi - hv + SYS_Bar_Ao)
                            End If
                        Case 3
                            Dim B_bxt As Integer
                            B_bxt = SYS_Bar_Lov_Top + add_fi
                            Dim b_xt As Decimal
                            b_xt = Support_List(e_node).B_Section.A_B
                            If b_xt >= (B_bxt * fi + SYS_Bar_Ao1) Then
                                B_x2 = XL_Node(e_node) + B_bxt * fi
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.H_Xt2 = B_x2
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_bxt * fi - b_xt + SYS_Bar_Ao1)
                                B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                                ' The cap here uses the start span Span_List(s_node + 1), as the
                                ' left cap does, since the drop starts from B_y1.
                                If B_x > Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 Then
                                    B_x = Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                                End If
                                bar_info.F_Shape.A_Type += 1
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.F_Y3 = B_y1 - B_x
                                bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                ' Caps J_L2 with the same limit used for the drop, but with
                                ' SYS_Bar_Ao.
                                bar_info.F_Shape.J_L2 = Math.Min(Round_50(B_bxt * fi - b_xt + SYS_Bar_Ao), Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao)
                            End If
                        ' Same as right-end type 3 except that the multiplier is SYS_Bar_Lod_Top.
                        Case 4
                            Dim B_bxd As Integer
                            B_bxd = SYS_Bar_Lod_Top + add_fi
                            Dim b_xd As Decimal
                            b_xd = Support_List(e_node).B_Section.A_B
                            If b_xd >= (B_bxd * fi + SYS_Bar_Ao1) Then
                                B_x2 = XL_Node(e_node) + B_bxd * fi
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.H_Xt2 = B_x2
                            Else
                                Dim B_x As Decimal
                                B_x = Round_50(B_bxd * fi - b_xd + SYS_Bar_Ao1)
                                B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                                If B_x > Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 Then
                                    B_x = Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                                End If
                                bar_info.F_Shape.A_Type += 1
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.F_Y3 = B_y1 - B_x
                                bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                bar_info.F_Shape.J_L2 = Math.Min(Round_50(B_bxd * fi - b_xd + SYS_Bar_Ao), Support_List(e_node).B_Section.B_H - Support_List(e_node).B_Section.D_Dy + Span_List(s_node + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao)
                            End If
                        ' Always turns down, at XR_Node(e_node) - Ao1, to the end span's bottom
                        ' plus 2 * Ao1, matching the mode 2 right end.
                        Case 5
                            B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                            B_y2 = Span_List(e_node).B_Section.D_Dy - Span_List(e_node).B_Section.B_H + 2 * SYS_Bar_Ao1
                            bar_info.F_Shape.A_Type += 1
                            bar_info.F_Shape.C_X2 = B_x2
                            bar_info.F_Shape.F_Y3 = B_y2
                            bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                            bar_info.F_Shape.J_L2 = Span_List(e_node).B_Section.B_H - 3 * SYS_Bar_Ao
                        ' Like right-end type 5, but measured from X_Node(e_node).
                        Case 6
                            B_x2 = X_Node(e_node) - SYS_Bar_Ao1
                            B_y2 = Span_List(e_node).B_Section.D_Dy - Span_List(e_node).B_Section.B_H + 2 * SYS_Bar_Ao1
                            bar_info.F_Shape.A_Type += 1
                            bar_info.F_Shape.C_X2 = B_x2
                            bar_info.F_Shape.F_Y3 = B_y2
                            bar_info.F_Shape.H_Xt2 = X_Node(e_node) - SYS_Bar_Ao
                            bar_info.F_Shape.J_L2 = Span_List(e_node).B_Section.B_H - 3 * SYS_Bar_Ao
                        Case 7
                            Dim B_loc_top As Integer
                            B_loc_top = SYS_Bar_Loc_Top + add_fi
                            Dim hd As Decimal
                            hd = Support_List(e_node).B_Section.A_B

                            ' At the last node (e_node = Span_Num), type 7 always turns down below
                            ' the end span's bottom by SYS_Bar_Loc_Top * B_Fi. At inner nodes it
                            ' follows the type 1 rules.
                            If e_node = Span_Num Then
                                B_x2 = XR_Node(e_node) - SYS_Bar_Ao1

                                bar_info.F_Shape.A_Type += 1
                                bar_info.F_Shape.C_X2 = B_x2
                                bar_info.F_Shape.F_Y3 = Span_List(e_node).B_Section.D_Dy - Span_List(e_node).B_Section.B_H - SYS_Bar_Loc_Top * bar_info.B_Fi
                                bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                bar_info.F_Shape.J_L2 = Span_List(e_node).B_Section.B_H + SYS_Bar_Loc_Top * bar_info.B_Fi - SYS_Bar_Ao
                            Else
                                ' Same width test as type 1; with hd below the threshold, the end
                                ' turns down and A_Type grows by one.
                                If hd >= (B_loc_top * fi + SYS_Bar_Ao1) Then
                                    B_x2 = XL_Node(e_node) + B_loc_top * fi
                                    bar_info.F_Shape.C_X2 = B_x2
                                    bar_info.F_Shape.H_Xt2 = B_x2
                                Else
                                    Dim B_x As Decimal
                                    B_x = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao1)
                                    B_x2 = XR_Node(e_node) - SYS_Bar_Ao1
                                    bar_info.F_Shape.A_Type += 1
                                    bar_info.F_Shape.C_X2 = B_x2
                                    bar_info.F_Shape.F_Y3 = B_y1 - B_x
                                    bar_info.F_Shape.H_Xt2 = XR_Node(e_node) - SYS_Bar_Ao
                                    bar_info.F_Shape.J_L2 = Round_50(B_loc_top * fi - hd + SYS_Bar_Ao)
                                End If
                            End If


                    End Select
                Else
                    ' Mirrors the left-end extend case: the straight end lies at XL_Node(e_node)
                    ' plus a multiple of fi. Types 3, 5 and 6 leave add_fi_loca at 0, so X2 falls
                    ' on XL_Node(e_node).
                    Dim add_fi_loca As Integer
                    Select Case Support_List(e_node).A_Type
                        Case 1, 7
                            add_fi_loca = add_fi + SYS_Bar_Loc_Top
                        Case 2
                            add_fi_loca = add_fi + SYS_Bar_Lov_Top
                        Case 4
                            add_fi_loca = add_fi + SYS_Bar_Lod_Top
                    End Select
                    B_x2 = XL_Node(e_node) + add_fi_loca * fi
                    bar_info.F_Shape.C_X2 = B_x2
                    bar_info.F_Shape.H_Xt2 = B_x2
                End If

            End If
            ' Stores the finished bar_info back in its list entry, at the same index i it was read
            ' from.
            molSYS_VAR.Bar_Main_Top_List(i) = bar_info
        Next
    End Sub
#End Region

End Module
