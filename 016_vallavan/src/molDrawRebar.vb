' Works out the drawn shape of every additional top bar in Bar_Add_Top_List by filling its I_Shape
' record: both end abscissas, the layer height, and an optional downward leg with its length at
' each end. Each bar's layer (D_Loc 1 to 3) sets how far below the span's D_Dy the bar sits. Each
' end's type (F_SType, H_EType) decides whether that end stops inside the neighbouring span at a
' fraction of its clear span or is anchored at the support. Layer-1 ends copy the matching main
' top bar where one exists. The start end is always worked out before the end end, because the end
' end adds its bend onto the A_Type that the start end set.
Imports System.Math
Imports sxcad.My.Resources
Partial Module molDraw

    ''' <summary>
    ''' Goes through the bars from 1 to Bar_Add_Top_Num and writes each result straight into
    ''' Bar_Add_Top_List(ix).I_Shape. A_Type counts segments: the start end sets it to 1 for a
    ''' straight start or 2 for a bent start, and a bent end end adds 1. So 3 means both ends bend,
    ''' and a 2 is told apart by whether I_L1 or J_L2 was set. The method reads the node arrays,
    ''' Span_List, Support_List, Rebar_List and Bar_Main_Top_List, so those must be filled before it
    ''' is called.
    ''' </summary>
    Sub Bar_Add_Top_Shaped()
        ' These are declared outside the loop, so they carry values from one bar to the next. The
        ' b_Sup_* widths are only set for support types 1 to 4 and 7, and only those types read
        ' them below.
        Dim loi_Xt1 As Decimal, loi_Xt2 As Decimal, hi_Y1 As Decimal, lo As Integer
        Dim b_Sup_L2 As Decimal, b_Sup_R2 As Decimal, b_Sup_L3 As Decimal, b_Sup_R3 As Decimal
        For ix As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(ix)
                ' ss and es are the start and end node indexes of the bar, and fi is the bar's
                ' B_Fi. Every anchor length below is hi * fi, with hi a multiplier taken from the
                ' SYS_Bar_* settings.
                Dim fi As Object = .B_Fi, sl As Object = .C_Quantity, ss As Object = .E_SNode, es As Object = .G_ENode
                ' lo is reset for every bar. It adds SYS_Bar_Lo_Add to the multiplier only when
                ' the start node's top E_k is positive, and it only enters the layer-1 lengths.
                lo = 0
                If Rebar_List(ss + 1).A_SNode.A_Top.E_k > 0 Then
                    lo = SYS_Bar_Lo_Add
                End If
                ' D_Loc picks the layer. Each deeper layer moves the bar down by one more
                ' SYS_Bar_Ao1 and insets its anchored ends by more cover. Any other D_Loc value
                ' leaves I_Shape untouched.
                Select Case .D_Loc
                    Case 1
                        ' An end of type 1 lies inside span ss, left of node ss, so its height
                        ' comes from that span. Otherwise the bar starts at the support and takes
                        ' its height from span ss + 1, the span to the right of the node.
                        If .F_SType = 1 Then
                            hi_Y1 = Span_List(ss).B_Section.D_Dy - SYS_Bar_Ao1
                        Else
                            hi_Y1 = Span_List(ss + 1).B_Section.D_Dy - SYS_Bar_Ao1
                        End If
                        .I_Shape.D_Y1 = hi_Y1
                        ' Type-1 start: the bar reaches left of node ss by the clear span divided
                        ' by SYS_Bar_Div_Top_1, passed through Round_50. For example, with
                        ' XL_Node(ss) = 6000 the start is 6000 minus Round_50(X_ClearSpan(ss) /
                        ' SYS_Bar_Div_Top_1). The start is always straight here.
                        If .F_SType = 1 Then
                            loi_Xt1 = XL_Node(ss) - Round_50(X_ClearSpan(ss) / SYS_Bar_Div_Top_1)
                            .I_Shape.A_Type = 1
                            .I_Shape.B_X1 = loi_Xt1
                            .I_Shape.G_Xt1 = loi_Xt1
                        Else
                            ' A layer-1 bar anchored at a support follows the first main top bar
                            ' that starts at the same node. It copies that bar's start abscissas
                            ' and height, so D_Y1 is overwritten and the height set just above is
                            ' dropped.
                            Dim is_Exist_Bar_Main As Boolean = False
                            For jx As Integer = 1 To Bar_Main_Top_Num
                                If ss = Bar_Main_Top_List(jx).D_SNode Then
                                    Dim shape_Main As molSYS_TYPE.Bar_Shape_Info = Bar_Main_Top_List(jx).F_Shape
                                    .I_Shape.B_X1 = shape_Main.B_X1
                                    .I_Shape.D_Y1 = shape_Main.D_Y1
                                    .I_Shape.G_Xt1 = shape_Main.G_Xt1
                                    ' The main bar is bent at its start when it is type 3, or type
                                    ' 2 with a nonzero I_L1. Only then does the added bar copy the
                                    ' leg bottom E_Y2 and the leg length I_L1.
                                    If (shape_Main.A_Type = 2 And shape_Main.I_L1 > 0) Or shape_Main.A_Type = 3 Then
                                        .I_Shape.A_Type = 2
                                        .I_Shape.E_Y2 = shape_Main.E_Y2
                                        .I_Shape.I_L1 = shape_Main.I_L1
                                    Else
                                        .I_Shape.A_Type = 1
                                    End If
                                    is_Exist_Bar_Main = True
                                    Exit For
                                End If
                            Next
                            If is_Exist_Bar_Main = False Then
                                ' With no matching main bar, the start is pulled back from the
                                ' right face of support ss by (multiplier + lo) * fi. For example,
                                ' with XR_Node = 5000, SYS_Bar_Loc_Top + lo = 30 and fi = 20, the
                                ' start is 5000 - 600 = 4400. Types 3, 5 and 6 set nothing here,
                                ' so the start fields keep the bar's earlier values.
                                Select Case Support_List(ss).A_Type
                                    Case 3, 6
                                    Case 1, 7
                                        Dim hi As Integer = SYS_Bar_Loc_Top + lo
                                        loi_Xt1 = XR_Node(ss) - hi * fi
                                        .I_Shape.A_Type = 1
                                        .I_Shape.B_X1 = loi_Xt1
                                        .I_Shape.G_Xt1 = loi_Xt1
                                    Case 2
                                        Dim hi As Integer = SYS_Bar_Lov_Top + lo
                                        loi_Xt1 = XR_Node(ss) - hi * fi
                                        .I_Shape.A_Type = 1
                                        .I_Shape.B_X1 = loi_Xt1
                                        .I_Shape.G_Xt1 = loi_Xt1
                                    Case 4
                                        Dim hi As Integer = SYS_Bar_Lod_Top + lo
                                        loi_Xt1 = XR_Node(ss) - hi * fi
                                        .I_Shape.A_Type = 1
                                        .I_Shape.B_X1 = loi_Xt1
                                        .I_Shape.G_Xt1 = loi_Xt1
                                    Case 5
                                End Select
                            End If
                        End If
                        ' lo is recomputed from the end node's own top E_k, so each end gets its
                        ' own extra multiplier.
                        If Rebar_List(es).C_ENode.A_Top.E_k = 0 Then
                            lo = 0
                        Else
                            lo = SYS_Bar_Lo_Add
                        End If
                        ' Type-1 end: the bar goes past the right face of node es into span es + 1
                        ' by Round_50 of that clear span divided by SYS_Bar_Div_Top_1. A_Type is
                        ' not changed, because the end stays straight.
                        If .H_EType = 1 Then
                            loi_Xt2 = XR_Node(es) + Round_50(X_ClearSpan(es + 1) / SYS_Bar_Div_Top_1)
                            .I_Shape.C_X2 = loi_Xt2
                            .I_Shape.H_Xt2 = loi_Xt2
                        Else
                            ' The end follows the first main top bar whose end node is es. Only
                            ' the end abscissas are copied; the height stays as the start end set
                            ' it.
                            Dim is_Exist_Bar_Main As Boolean = False
                            For jx As Integer = 1 To Bar_Main_Top_Num
                                If es = Bar_Main_Top_List(jx).E_ENode Then
                                    Dim shape_Main As molSYS_TYPE.Bar_Shape_Info = Bar_Main_Top_List(jx).F_Shape
                                    .I_Shape.C_X2 = shape_Main.C_X2
                                    .I_Shape.H_Xt2 = shape_Main.H_Xt2
                                    If (shape_Main.A_Type = 2 And shape_Main.J_L2 > 0) Or shape_Main.A_Type = 3 Then
                                        ' The main bar's end is bent, so the added bar gains one
                                        ' segment on top of whatever its start end set.
                                        .I_Shape.A_Type += 1
                                        .I_Shape.F_Y3 = shape_Main.F_Y3
                                        .I_Shape.J_L2 = shape_Main.J_L2
                                    End If
                                    is_Exist_Bar_Main = True
                                    Exit For
                                End If
                            Next
                            If is_Exist_Bar_Main = False Then
                                ' With no matching main bar, the end runs from the left face of
                                ' support es to the right by the same multiplier-plus-lo length
                                ' used at the start. Types 3, 5 and 6 leave the end fields
                                ' unchanged.
                                Select Case Support_List(es).A_Type
                                    Case 3, 6
                                    Case 1, 7
                                        Dim hi As Integer = SYS_Bar_Loc_Top + lo
                                        loi_Xt2 = XL_Node(es) + hi * fi
                                        .I_Shape.C_X2 = loi_Xt2
                                        .I_Shape.H_Xt2 = loi_Xt2
                                    Case 2
                                        Dim hi As Integer = SYS_Bar_Lov_Top + lo
                                        loi_Xt2 = XL_Node(es) + hi * fi
                                        .I_Shape.C_X2 = loi_Xt2
                                        .I_Shape.H_Xt2 = loi_Xt2
                                    Case 4
                                        Dim hi As Integer = SYS_Bar_Lod_Top + lo
                                        loi_Xt2 = XL_Node(es) + hi * fi
                                        .I_Shape.C_X2 = loi_Xt2
                                        .I_Shape.H_Xt2 = loi_Xt2
                                    Case 5
                                End Select
                            End If
                        End If
                    ' Second layer: the bar sits two SYS_Bar_Ao1 below D_Dy. Anchored ends are
                    ' worked out from the support's type and width instead of from a main bar.
                    Case 2
                        If .F_SType = 1 Then
                            hi_Y1 = Span_List(ss).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                        Else
                            hi_Y1 = Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1
                        End If
                        .I_Shape.D_Y1 = hi_Y1
                        If .F_SType = 1 Then
                            ' When the span's middle top C_m is 0 and its A_n is below the
                            ' capacity of the span's capacity entry, the next divisor
                            ' SYS_Bar_Div_Top_2 is used instead of SYS_Bar_Div_Top_1. VB's And
                            ' evaluates both sides, so the Bar_Capacity lookup always runs.
                            If Rebar_List(ss).B_MNode.A_Top.C_m = 0 And Rebar_List(ss).B_MNode.A_Top.A_n < Bar_Capacity(Span_List(ss).E_BarCapacity_ID).A_Capacity Then
                                loi_Xt1 = XL_Node(ss) - Round_50(X_ClearSpan(ss) / SYS_Bar_Div_Top_2)
                            Else
                                loi_Xt1 = XL_Node(ss) - Round_50(X_ClearSpan(ss) / SYS_Bar_Div_Top_1)
                            End If
                            .I_Shape.A_Type = 1
                            .I_Shape.B_X1 = loi_Xt1
                            .I_Shape.G_Xt1 = loi_Xt1
                        Else
                            ' hi starts at SYS_Bar_Lov_Top and keeps that value for types 5 and 6,
                            ' and for any type outside 1 to 7. The support width b_Sup_L2 is only
                            ' read for types 1 to 4 and 7.
                            Dim hi As Integer = SYS_Bar_Lov_Top
                            Select Case Support_List(ss).A_Type
                                Case 1, 7
                                    hi = SYS_Bar_Loc_Top
                                    b_Sup_L2 = Support_List(ss).B_Section.A_B
                                Case 2, 3
                                    hi = SYS_Bar_Lov_Top
                                    b_Sup_L2 = Support_List(ss).B_Section.A_B
                                Case 4
                                    hi = SYS_Bar_Lod_Top
                                    b_Sup_L2 = Support_List(ss).B_Section.A_B
                                Case 5
                                Case 6
                            End Select
                            ' When the bar can't pass over the left node, it has to be anchored
                            ' inside support ss. How it is anchored depends on SYS_CACH_TINH_NEO.
                            If Check_Can_Extend_Top_LeftNode(ss) = False Then
                                ' In this mode types 5 and 6 get a straight start inset from the
                                ' left face. Every other type drops a leg to near the bottom of
                                ' span ss + 1. For example, with D_Dy = 500, B_H = 500,
                                ' SYS_Bar_Ao1 = 25 and SYS_Bar_Ao = 25, the leg bottom E_Y2 is 50
                                ' and I_L1 is 500 - 100 = 400. The B_X1 and E_Y2 fields use
                                ' SYS_Bar_Ao1, while G_Xt1 and I_L1 use SYS_Bar_Ao.
                                If SYS_CACH_TINH_NEO = 2 Then
                                    Select Case Support_List(ss).A_Type
                                        Case 5, 6
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                            .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                        Case Else
                                            .I_Shape.A_Type = 2
                                            .I_Shape.B_X1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                            .I_Shape.E_Y2 = Span_List(ss + 1).B_Section.D_Dy - Span_List(ss + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                                            .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                            .I_Shape.I_L1 = Span_List(ss + 1).B_Section.B_H - 4 * SYS_Bar_Ao
                                    End Select
                                Else
                                    ' The straight anchor fits when the support width covers hi *
                                    ' fi plus two SYS_Bar_Ao1. For example, a width of 700 against
                                    ' 600 + 50 keeps the bar straight, starting 600 left of the
                                    ' right face.
                                    Select Case Support_List(ss).A_Type
                                        Case 1, 2
                                            If b_Sup_L2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                loi_Xt1 = XR_Node(ss) - hi * fi
                                                .I_Shape.A_Type = 1
                                                .I_Shape.B_X1 = loi_Xt1
                                                .I_Shape.G_Xt1 = loi_Xt1
                                            Else
                                                ' When the anchor does not fit, the shortfall
                                                ' becomes a downward leg. With a width of 400, hi *
                                                ' fi = 600 and SYS_Bar_Ao1 = 25, the leg is Round_50
                                                ' of 600 - 400 + 50 = 250. The bar starts two
                                                ' SYS_Bar_Ao1 inside the left face, and the leg
                                                ' bottom is hi_Y1 minus that value.
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao1)
                                                loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = loi_Xt1
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao)
                                            End If
                                        Case 3, 4
                                            If b_Sup_L2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                loi_Xt1 = XR_Node(ss) - hi * fi
                                                .I_Shape.A_Type = 1
                                                .I_Shape.B_X1 = loi_Xt1
                                                .I_Shape.G_Xt1 = loi_Xt1
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao1)
                                                loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                                ' For types 3 and 4, the leg depth is capped at the
                                                ' support's B_H minus its D_Dy, plus the span's
                                                ' D_Dy, minus two SYS_Bar_Ao1 and 150. For example,
                                                ' with 500 - 500 + 500 - 50 - 150 the cap is 300,
                                                ' and the I_L1 on the next lines is limited in the
                                                ' same way with SYS_Bar_Ao.
                                                If goc_Oi_Tam_Neo_Bar > Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150 Then
                                                    goc_Oi_Tam_Neo_Bar = Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150
                                                End If
                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = loi_Xt1
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = Min(Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao), Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao - 150)
                                            End If
                                        ' Types 5 and 6 never bend in this mode; the start is only
                                        ' inset from the left face of the support.
                                        Case 5, 6
                                            loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = loi_Xt1
                                            .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                        Case 7
                                            ' At node 0, the first node, type 7 always bends. The
                                            ' full unrounded hi * fi becomes the leg, with no
                                            ' width test.
                                            If ss = 0 Then
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = hi * fi
                                                loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = loi_Xt1
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = goc_Oi_Tam_Neo_Bar
                                            Else
                                                If b_Sup_L2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                    loi_Xt1 = XR_Node(ss) - hi * fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = loi_Xt1
                                                    .I_Shape.G_Xt1 = loi_Xt1
                                                Else
                                                    Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao1)
                                                    loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = loi_Xt1
                                                    .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                    .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                                    .I_Shape.I_L1 = Round_50(hi * fi - b_Sup_L2 + 2 * SYS_Bar_Ao)
                                                End If
                                            End If
                                    End Select
                                End If
                            Else
                                ' When the bar can pass over the node, it simply continues hi * fi
                                ' past the support, measured back from the right face, and stays
                                ' straight.
                                loi_Xt1 = XR_Node(ss) - hi * fi
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = loi_Xt1
                                .I_Shape.G_Xt1 = loi_Xt1
                            End If
                        End If
                        ' The end mirrors the start: a type-1 end reaches into span es + 1 by a
                        ' fraction of its clear span, switching to SYS_Bar_Div_Top_2 under the
                        ' same C_m and capacity test, here applied to span es + 1.
                        If .H_EType = 1 Then
                            If Rebar_List(es + 1).B_MNode.A_Top.C_m = 0 And Rebar_List(es + 1).B_MNode.A_Top.A_n < Bar_Capacity(Span_List(es + 1).E_BarCapacity_ID).A_Capacity Then
                                loi_Xt2 = XR_Node(es) + Round_50(X_ClearSpan(es + 1) / SYS_Bar_Div_Top_2)
                            Else
                                loi_Xt2 = XR_Node(es) + Round_50(X_ClearSpan(es + 1) / SYS_Bar_Div_Top_1)
                            End If
                            .I_Shape.C_X2 = loi_Xt2
                            .I_Shape.H_Xt2 = loi_Xt2
                        Else
                            ' The multiplier and support width are chosen for support es the same
                            ' way as for the start node, into b_Sup_R2.
                            Dim hi As Integer = SYS_Bar_Lov_Top
                            Select Case Support_List(es).A_Type
                                Case 1, 7
                                    hi = SYS_Bar_Loc_Top
                                    b_Sup_R2 = Support_List(es).B_Section.A_B
                                Case 2, 3
                                    hi = SYS_Bar_Lov_Top
                                    b_Sup_R2 = Support_List(es).B_Section.A_B
                                Case 4
                                    hi = SYS_Bar_Lod_Top
                                    b_Sup_R2 = Support_List(es).B_Section.A_B
                                Case 5
                                Case 6
                            End Select
                            If Check_Can_Extend_Top_RightNode(es) = False Then
                                ' The mirror of the left-node rule. A bent end adds one to A_Type,
                                ' and its leg uses span es, the span left of the end node. For
                                ' types 5 and 6 A_Type is kept as set.
                                If SYS_CACH_TINH_NEO = 2 Then
                                    Select Case Support_List(es).A_Type
                                        Case 5, 6
                                            .I_Shape.A_Type = .I_Shape.A_Type
                                            .I_Shape.C_X2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                            .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                        Case Else
                                            .I_Shape.A_Type = .I_Shape.A_Type + 1
                                            .I_Shape.C_X2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                            .I_Shape.F_Y3 = Span_List(es).B_Section.D_Dy - Span_List(es).B_Section.B_H + 2 * SYS_Bar_Ao1
                                            .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                            .I_Shape.J_L2 = Span_List(es).B_Section.B_H - 4 * SYS_Bar_Ao
                                    End Select
                                Else
                                    Select Case Support_List(es).A_Type
                                        Case 1, 2
                                            ' A straight end runs from the left face of support es
                                            ' by hi * fi. A bent end sits two SYS_Bar_Ao1 inside
                                            ' the right face, with its leg height taken from the
                                            ' shortfall against b_Sup_R2.
                                            If b_Sup_R2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                loi_Xt2 = XL_Node(es) + hi * fi
                                                .I_Shape.C_X2 = loi_Xt2
                                                .I_Shape.H_Xt2 = loi_Xt2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao1)
                                                loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = loi_Xt2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao)
                                            End If
                                        Case 3, 4
                                            If b_Sup_R2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                loi_Xt2 = XL_Node(es) + hi * fi
                                                .I_Shape.C_X2 = loi_Xt2
                                                .I_Shape.H_Xt2 = loi_Xt2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao1)
                                                loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                                ' The same leg cap as at the start, built from
                                                ' support es and span es.
                                                If goc_Oi_Tam_Neo_Bar > Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150 Then
                                                    goc_Oi_Tam_Neo_Bar = Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150
                                                End If
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = loi_Xt2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = Min(Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao), Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao - 150)
                                            End If
                                        Case 5, 6
                                            loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                            .I_Shape.C_X2 = loi_Xt2
                                            .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                        Case 7
                                            ' At the last node (es equal to Span_Num), type 7
                                            ' always bends, with the full hi * fi as its leg, just
                                            ' as node 0 does at the start.
                                            If es = Span_Num Then
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = hi * fi
                                                loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = loi_Xt2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = goc_Oi_Tam_Neo_Bar
                                            Else
                                                If b_Sup_R2 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                    loi_Xt2 = XL_Node(es) + hi * fi
                                                    .I_Shape.C_X2 = loi_Xt2
                                                    .I_Shape.H_Xt2 = loi_Xt2
                                                Else
                                                    Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao1)
                                                    loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                                    .I_Shape.A_Type += 1
                                                    .I_Shape.C_X2 = loi_Xt2
                                                    .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                    .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                                    .I_Shape.J_L2 = Round_50(hi * fi - b_Sup_R2 + 2 * SYS_Bar_Ao)
                                                End If
                                            End If
                                    End Select
                                End If
                            Else
                                ' When the bar can pass over the node, the end simply runs hi * fi
                                ' past the left face of support es.
                                loi_Xt2 = XL_Node(es) + hi * fi
                                .I_Shape.C_X2 = loi_Xt2
                                .I_Shape.H_Xt2 = loi_Xt2
                            End If
                        End If
                    ' Third layer: the bar sits three SYS_Bar_Ao1 below D_Dy, and anchored ends
                    ' are inset by three cover widths instead of two.
                    Case 3
                        If .F_SType = 1 Then
                            hi_Y1 = Span_List(ss).B_Section.D_Dy - 3 * SYS_Bar_Ao1
                        Else
                            hi_Y1 = Span_List(ss + 1).B_Section.D_Dy - 3 * SYS_Bar_Ao1
                        End If
                        .I_Shape.D_Y1 = hi_Y1
                        If .F_SType = 1 Then
                            ' One step further along the divisors than layer 2: SYS_Bar_Div_Top_3
                            ' when the span's C_m is 0 and A_n is below capacity, otherwise
                            ' SYS_Bar_Div_Top_2.
                            If Rebar_List(ss).B_MNode.A_Top.C_m = 0 And Rebar_List(ss).B_MNode.A_Top.A_n < Bar_Capacity(Span_List(ss).E_BarCapacity_ID).A_Capacity Then
                                loi_Xt1 = XL_Node(ss) - Round_50(X_ClearSpan(ss) / SYS_Bar_Div_Top_3)
                            Else
                                loi_Xt1 = XL_Node(ss) - Round_50(X_ClearSpan(ss) / SYS_Bar_Div_Top_2)
                            End If
                            .I_Shape.A_Type = 1
                            .I_Shape.B_X1 = loi_Xt1
                            .I_Shape.G_Xt1 = loi_Xt1
                        Else
                            Dim hi As Integer = SYS_Bar_Lov_Top
                            Select Case Support_List(ss).A_Type
                                Case 1, 7
                                    hi = SYS_Bar_Loc_Top
                                    b_Sup_L3 = Support_List(ss).B_Section.A_B
                                Case 2, 3
                                    hi = SYS_Bar_Lov_Top
                                    b_Sup_L3 = Support_List(ss).B_Section.A_B
                                Case 4
                                    hi = SYS_Bar_Lod_Top
                                    b_Sup_L3 = Support_List(ss).B_Section.A_B
                                Case 5
                                Case 6
                            End Select
                            If Check_Can_Extend_Top_LeftNode(ss) = False Then
                                ' In this mode, every support type on layer 3 bends at the start,
                                ' with no per-type choice. The leg length is B_H of span ss + 1
                                ' minus five SYS_Bar_Ao.
                                If SYS_CACH_TINH_NEO = 2 Then
                                    .I_Shape.A_Type = 2
                                    .I_Shape.B_X1 = XL_Node(ss) + 3 * SYS_Bar_Ao1
                                    .I_Shape.E_Y2 = Span_List(ss + 1).B_Section.D_Dy - Span_List(ss + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                                    .I_Shape.G_Xt1 = XL_Node(ss) + 3 * SYS_Bar_Ao
                                    .I_Shape.I_L1 = Span_List(ss + 1).B_Section.B_H - 5 * SYS_Bar_Ao
                                Else
                                    Select Case Support_List(ss).A_Type
                                        Case 1, 2
                                            ' The same width test as layer 2. When the anchor does
                                            ' not fit, the inset and the leg length use three
                                            ' cover widths. For example, with a width of 400, hi *
                                            ' fi = 600 and SYS_Bar_Ao1 = 25, the leg is Round_50
                                            ' of 600 - 400 + 75 = 275.
                                            If b_Sup_L3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                Dim hi_X2 As Decimal = XR_Node(ss) - hi * fi
                                                .I_Shape.A_Type = 1
                                                .I_Shape.B_X1 = hi_X2
                                                .I_Shape.G_Xt1 = hi_X2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao1)
                                                Dim hi_X2 As Decimal = XL_Node(ss) + 3 * SYS_Bar_Ao1

                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = hi_X2
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 3 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao)
                                            End If
                                        Case 3, 4
                                            If b_Sup_L3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                Dim hi_X2 As Decimal = XR_Node(ss) - hi * fi
                                                .I_Shape.A_Type = 1
                                                .I_Shape.B_X1 = hi_X2
                                                .I_Shape.G_Xt1 = hi_X2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao1)
                                                Dim hi_X2 As Decimal = XL_Node(ss) + 3 * SYS_Bar_Ao1
                                                ' The same cap as in layer 2 limits the leg depth
                                                ' for support types 3 and 4.
                                                If goc_Oi_Tam_Neo_Bar > Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150 Then
                                                    goc_Oi_Tam_Neo_Bar = Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150
                                                End If
                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = hi_X2
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 3 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = Min(Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao), Support_List(ss).B_Section.B_H - Support_List(ss).B_Section.D_Dy + Span_List(ss + 1).B_Section.D_Dy - 2 * SYS_Bar_Ao - 150)
                                            End If
                                        Case 5, 6
                                            loi_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao1
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = loi_Xt1
                                            .I_Shape.G_Xt1 = XL_Node(ss) + 2 * SYS_Bar_Ao
                                        Case 7
                                            ' At node 0, type 7 on layer 3 drops a leg of the full
                                            ' hi * fi from a start inset by three SYS_Bar_Ao1.
                                            If ss = 0 Then
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = hi * fi
                                                Dim hi_X1 As Decimal = XL_Node(ss) + 3 * SYS_Bar_Ao1
                                                .I_Shape.A_Type = 2
                                                .I_Shape.B_X1 = hi_X1
                                                .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.G_Xt1 = XL_Node(ss) + 3 * SYS_Bar_Ao
                                                .I_Shape.I_L1 = goc_Oi_Tam_Neo_Bar
                                            Else
                                                If b_Sup_L3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                    Dim hi_X1 As Decimal = XR_Node(ss) - hi * fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = hi_X1
                                                    .I_Shape.G_Xt1 = hi_X1
                                                Else
                                                    Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao1)
                                                    Dim hi_X1 As Decimal = XL_Node(ss) + 3 * SYS_Bar_Ao1
                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = hi_X1
                                                    .I_Shape.E_Y2 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                    .I_Shape.G_Xt1 = XL_Node(ss) + 3 * SYS_Bar_Ao
                                                    .I_Shape.I_L1 = Round_50(hi * fi - b_Sup_L3 + 3 * SYS_Bar_Ao)

                                                End If
                                            End If
                                    End Select
                                End If
                            Else
                                ' When the bar can pass over the node, the start is hi * fi back
                                ' from the right face of support ss and stays straight.
                                Dim hi_X1 As Decimal = XR_Node(ss) - hi * fi
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = hi_X1
                                .I_Shape.G_Xt1 = hi_X1
                            End If
                        End If
                        ' A layer-3 type-1 end picks between SYS_Bar_Div_Top_3 and
                        ' SYS_Bar_Div_Top_2 from span es + 1's C_m and its capacity.
                        If .H_EType = 1 Then
                            If Rebar_List(es + 1).B_MNode.A_Top.C_m = 0 And Rebar_List(es + 1).B_MNode.A_Top.A_n < Bar_Capacity(Span_List(es + 1).E_BarCapacity_ID).A_Capacity Then
                                loi_Xt2 = XR_Node(es) + Round_50(X_ClearSpan(es + 1) / SYS_Bar_Div_Top_3)
                            Else
                                loi_Xt2 = XR_Node(es) + Round_50(X_ClearSpan(es + 1) / SYS_Bar_Div_Top_2)
                            End If
                            .I_Shape.C_X2 = loi_Xt2
                            .I_Shape.H_Xt2 = loi_Xt2
                        Else
                            Dim hi As Integer = SYS_Bar_Lov_Top
                            Select Case Support_List(es).A_Type
                                Case 1, 7
                                    hi = SYS_Bar_Loc_Top
                                    b_Sup_R3 = Support_List(es).B_Section.A_B
                                Case 2, 3
                                    hi = SYS_Bar_Lov_Top
                                    b_Sup_R3 = Support_List(es).B_Section.A_B
                                Case 4
                                    hi = SYS_Bar_Lod_Top
                                    b_Sup_R3 = Support_List(es).B_Section.A_B
                                Case 5
                                Case 6
                            End Select
                            ' This mirrors the layer-3 start: in this mode every support type gets
                            ' a leg at the end, and A_Type rises by one on top of the start's
                            ' value.
                            If Check_Can_Extend_Top_RightNode(es) = False Then
                                If SYS_CACH_TINH_NEO = 2 Then
                                    .I_Shape.A_Type += 1
                                    .I_Shape.C_X2 = XR_Node(es) - 3 * SYS_Bar_Ao1
                                    .I_Shape.F_Y3 = Span_List(es).B_Section.D_Dy - Span_List(es).B_Section.B_H + 2 * SYS_Bar_Ao1
                                    .I_Shape.H_Xt2 = XR_Node(es) - 3 * SYS_Bar_Ao
                                    .I_Shape.J_L2 = Span_List(es).B_Section.B_H - 5 * SYS_Bar_Ao
                                Else
                                    Select Case Support_List(es).A_Type
                                        Case 1, 2
                                            ' A straight end is measured from the left face of
                                            ' support es. A bent end is inset three SYS_Bar_Ao1
                                            ' from the right face, with its leg worked out from
                                            ' the shortfall against b_Sup_R3.
                                            If b_Sup_R3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                Dim hi_X2 As Decimal = XL_Node(es) + hi * fi
                                                .I_Shape.C_X2 = hi_X2
                                                .I_Shape.H_Xt2 = hi_X2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao1)
                                                Dim hi_X2 As Decimal = XR_Node(es) - 3 * SYS_Bar_Ao1
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = hi_X2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 3 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao)
                                            End If
                                        Case 3, 4
                                            If b_Sup_R3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                Dim hi_X2 As Decimal = XL_Node(es) + hi * fi
                                                .I_Shape.C_X2 = hi_X2
                                                .I_Shape.H_Xt2 = hi_X2
                                            Else
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao1)
                                                Dim hi_X2 As Decimal = XR_Node(es) - 3 * SYS_Bar_Ao1
                                                If goc_Oi_Tam_Neo_Bar > Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150 Then
                                                    goc_Oi_Tam_Neo_Bar = Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao1 - 150
                                                End If
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = hi_X2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 3 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = Min(Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao), Support_List(es).B_Section.B_H - Support_List(es).B_Section.D_Dy + Span_List(es).B_Section.D_Dy - 2 * SYS_Bar_Ao - 150)
                                            End If
                                        Case 5, 6
                                            loi_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao1
                                            .I_Shape.C_X2 = loi_Xt2
                                            .I_Shape.H_Xt2 = XR_Node(es) - 2 * SYS_Bar_Ao
                                        Case 7
                                            ' At the last node, type 7 always bends, with the full
                                            ' hi * fi as its leg and three cover widths of inset.
                                            If es = Span_Num Then
                                                Dim goc_Oi_Tam_Neo_Bar As Decimal = hi * fi
                                                Dim hi_X2 As Decimal = XR_Node(es) - 3 * SYS_Bar_Ao1
                                                .I_Shape.A_Type += 1
                                                .I_Shape.C_X2 = hi_X2
                                                .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                .I_Shape.H_Xt2 = XR_Node(es) - 3 * SYS_Bar_Ao
                                                .I_Shape.J_L2 = goc_Oi_Tam_Neo_Bar
                                            Else
                                                If b_Sup_R3 >= hi * fi + 2 * SYS_Bar_Ao1 Then
                                                    Dim hi_X2 As Decimal = XL_Node(es) + hi * fi
                                                    .I_Shape.C_X2 = hi_X2
                                                    .I_Shape.H_Xt2 = hi_X2
                                                Else
                                                    Dim goc_Oi_Tam_Neo_Bar As Decimal = Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao1)
                                                    Dim hi_X2 As Decimal = XR_Node(es) - 3 * SYS_Bar_Ao1
                                                    .I_Shape.A_Type += 1
                                                    .I_Shape.C_X2 = hi_X2
                                                    .I_Shape.F_Y3 = hi_Y1 - goc_Oi_Tam_Neo_Bar
                                                    .I_Shape.H_Xt2 = XR_Node(es) - 3 * SYS_Bar_Ao
                                                    .I_Shape.J_L2 = Round_50(hi * fi - b_Sup_R3 + 3 * SYS_Bar_Ao)
                                                End If
                                            End If
                                    End Select
                                End If
                            Else
                                ' When the bar can pass over the node, the end runs hi * fi past
                                ' the left face of support es and stays straight.
                                Dim hi_X2 As Decimal = XL_Node(es) + hi * fi
                                .I_Shape.C_X2 = hi_X2
                                .I_Shape.H_Xt2 = hi_X2
                            End If
                        End If
                End Select
            End With

        Next
    End Sub

End Module
