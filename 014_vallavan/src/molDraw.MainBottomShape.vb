' Works out the drawn shape of every bottom main bar by placing its two anchorage ends, and writes
' the results into each bar's F_Shape. Each end checks whether a straight anchorage fits inside
' the support. If it does not, the bar is bent up into the section, and the bend is stepped inward
' one cover spacing at a time until its leg clears the legs of the top main and additional top
' bars ending at the same node. The left end runs first and sets A_Type and the Y values. The
' right end then adds to A_Type, so the left end must be processed first.
Imports sxcad.molSYS_VAR
Imports sxcad.molSYS_TYPE
Imports sxcad.molFunc

Partial Module molDraw

#Region "Bar_Shape"
    ''' <summary>
    ''' Reads the top main and additional top bar lists, so their F_Shape.I_L1 and J_L2 should
    ''' already be set when this runs. Each bar is edited in a local copy and stored back at the end
    ''' of the loop.
    ''' </summary>
    Public Sub Bar_Main_Bottom_Shaped()
        Dim i As Integer, MLD1 As decimal
        Dim X_VT1 As decimal, X_VP1 As decimal
        ' D_Add_Left holds the extra anchorage multiplier for whichever end is being handled; it
        ' is reused for the right end.
        Dim D_Add_Left As Integer
        ' VTm is a multiplier of S_Fi. VTm * S_Fi is the anchorage length the end needs.
        Dim VTm As Integer
        For i = 1 To Bar_Main_Bottom_Num
            ' t_Bar is changed locally and assigned back into Bar_Main_Bottom_List(i) at the end
            ' of the iteration.
            Dim t_Bar As Bar_Main_Info = Bar_Main_Bottom_List(i)
            Dim S_Fi As Object = t_Bar.B_Fi, S_Num As Object = t_Bar.C_Quantity
            Dim N_Span As Object = t_Bar.D_SNode, N_Enode As Object = t_Bar.E_ENode

            Dim bL1 As Boolean = False

            Dim d_Tii As Decimal
            ' Only the first top main bar that starts at the same node counts (Exit For). Its left
            ' leg length I_L1 becomes d_Tii.
            For i4 As Integer = 1 To Bar_Main_Top_Num
                Dim r_Bar As Bar_Main_Info = Bar_Main_Top_List(i4)
                If t_Bar.D_SNode = r_Bar.D_SNode Then
                    d_Tii = r_Bar.F_Shape.I_L1 : bL1 = True
                    Exit For
                End If
            Next

            Dim bL4 As Boolean = False
            Dim bL6 As Boolean = False

            Dim d_TAdd_Left As Decimal
            Dim d_TAdd_Right As Decimal

            ' Only additional top bars of start type 2 count here. D_Loc 2 fills the left slot and
            ' D_Loc 3 fills the right slot. With no Exit For, the last matching bar in the list
            ' wins each slot.
            For i51 As Integer = 1 To Bar_Add_Top_Num
                Dim r_Bar As Bar_Add_Info = Bar_Add_Top_List(i51)
                If t_Bar.D_SNode = r_Bar.E_SNode And r_Bar.F_SType = 2 And r_Bar.D_Loc = 2 Then
                    d_TAdd_Left = r_Bar.I_Shape.I_L1 : bL4 = True
                End If

                If t_Bar.D_SNode = r_Bar.E_SNode And r_Bar.F_SType = 2 And r_Bar.D_Loc = 3 Then
                    d_TAdd_Right = r_Bar.I_Shape.I_L1 : bL6 = True
                End If
            Next

            ' The bar's Y is the section's D_Dy minus its height plus the cover. For example, D_Dy
            ' 0, B_H 500 and SYS_Bar_Ao1 30 give -470. Both ends use this value for their bent
            ' legs.
            MLD1 = Span_List(N_Span + 1).B_Section.D_Dy - Span_List(N_Span + 1).B_Section.B_H + SYS_Bar_Ao1

            t_Bar.F_Shape.D_Y1 = MLD1

            ' A nonzero E_k on the bottom side of the start node adds SYS_Bar_Lo_Add to the
            ' anchorage multiplier.
            If Rebar_List(N_Span + 1).A_SNode.B_Bottom.E_k = 0 Then
                D_Add_Left = 0
            Else
                D_Add_Left = SYS_Bar_Lo_Add
            End If
            ' This default stays in force for support types 5 and 6 and for any type not listed
            ' below. For those types SuportSize2 also stays 0.
            VTm = SYS_Bar_Lov_Bottom + D_Add_Left

            Dim SuportSize2 As Decimal

            ' The support type chooses the anchorage multiplier: Loc for types 1 and 7, Lov for
            ' types 2 and 3, Lod for type 4. Types 1 to 4 and 7 also take the support width A_B.
            Select Case Support_List(N_Span).A_Type
                Case 1, 7
                    VTm = SYS_Bar_Loc_Bottom + D_Add_Left
                    SuportSize2 = Support_List(N_Span).B_Section.A_B

                Case 2, 3
                    VTm = SYS_Bar_Lov_Bottom + D_Add_Left
                    SuportSize2 = Support_List(N_Span).B_Section.A_B
                Case 4
                    VTm = SYS_Bar_Lod_Bottom + D_Add_Left
                    SuportSize2 = Support_List(N_Span).B_Section.A_B

                Case 5

                Case 6

            End Select

            ' In calculation mode 2 the end is never bent. The bar starts one cover inside the
            ' left face of the node.
            If SYS_CACH_TINH_NEO = 2 Then
                t_Bar.F_Shape.A_Type = 1
                t_Bar.F_Shape.B_X1 = XL_Node(N_Span) + SYS_Bar_Ao1
                t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + SYS_Bar_Ao
            Else
                ' The bend logic below runs only when the bar cannot extend past the left node.
                ' Otherwise it takes the straight branch further down.
                If Check_Can_Extend_Bottom_LeftNode(N_Span) = False Then

                    Select Case Support_List(N_Span).A_Type
                        ' For types 1, 2 and 7, the width needed for a straight end grows with the
                        ' top bars found. No top main bar needs VTm*S_Fi plus one cover; a top
                        ' main bar alone needs two; adding a left additional bar needs three; any
                        ' right additional bar needs four. With VTm*S_Fi = 600 and cover 25, a top
                        ' main bar with a left additional bar needs width 675.
                        Case 1, 2, 7
                            'neu nut giua khong co thep Bat dau
                            If ((bL1 = False And SuportSize2 >= VTm * S_Fi + SYS_Bar_Ao1) Or (bL1 = True And bL4 = False And bL6 = False And SuportSize2 >= VTm * S_Fi + 2 * SYS_Bar_Ao1) Or (bL1 = True And bL4 = True And bL6 = False And SuportSize2 >= VTm * S_Fi + 3 * SYS_Bar_Ao1) Or (bL1 = True And bL6 = True And SuportSize2 >= VTm * S_Fi + 4 * SYS_Bar_Ao1)) Then
                                ' For a straight end, the bar begins VTm*S_Fi to the left of the
                                ' node's right face, so its full anchorage lies inside the
                                ' support.
                                X_VT1 = XR_Node(N_Span) - VTm * S_Fi
                                t_Bar.F_Shape.A_Type = 1
                                t_Bar.F_Shape.B_X1 = X_VT1
                                t_Bar.F_Shape.G_Xt1 = X_VT1
                            Else
                                'neu nut giua khong co thep Tìm toa do du phong !
                                X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + SYS_Bar_Ao1)

                                ' X_VP1 is the vertical leg: the anchorage that the support width
                                ' cannot hold, rounded with Round_50. The first layer sits one
                                ' cover in. It is used if there is no top main bar, or if this leg
                                ' plus the top bar's leg fits in B_H less three covers. For
                                ' example, 600 - 400 + 25 gives Round_50(225).
                                If bL1 = False Or (X_VP1 + d_Tii <= Span_List(N_Span + 1).B_Section.B_H - 3 * SYS_Bar_Ao1) Then
                                    X_VT1 = XL_Node(N_Span) + SYS_Bar_Ao1
                                    t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + SYS_Bar_Ao
                                    t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + SYS_Bar_Ao)
                                Else
                                    ' Second layer, two covers in. The leg grows by one cover and
                                    ' is checked against the left additional bar's leg and B_H
                                    ' less four covers.
                                    X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 2 * SYS_Bar_Ao1)
                                    If bL4 = False Or (X_VP1 + d_TAdd_Left <= Span_List(N_Span + 1).B_Section.B_H - 4 * SYS_Bar_Ao1) Then
                                        X_VT1 = XL_Node(N_Span) + 2 * SYS_Bar_Ao1
                                        t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 2 * SYS_Bar_Ao
                                        t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 2 * SYS_Bar_Ao)
                                    Else
                                        ' Third layer, three covers in. It is checked against the
                                        ' right additional bar's leg and B_H less five covers.
                                        X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 3 * SYS_Bar_Ao1)
                                        If bL6 = False Or (X_VP1 + d_TAdd_Right <= Span_List(N_Span + 1).B_Section.B_H - 5 * SYS_Bar_Ao1) Then
                                            X_VT1 = XL_Node(N_Span) + 3 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 3 * SYS_Bar_Ao
                                            t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 3 * SYS_Bar_Ao)
                                        Else
                                            ' Fourth layer, four covers in. It is taken without a
                                            ' further check once every tighter layer has failed.
                                            X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 4 * SYS_Bar_Ao1)
                                            X_VT1 = XL_Node(N_Span) + 4 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 4 * SYS_Bar_Ao
                                            t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 4 * SYS_Bar_Ao)

                                        End If
                                    End If
                                End If
                                ' A_Type 2 marks a bend at the left end. E_Y2 is the top of the
                                ' bent leg, measured up from the bar's Y.
                                t_Bar.F_Shape.A_Type = 2
                                t_Bar.F_Shape.B_X1 = X_VT1
                                t_Bar.F_Shape.E_Y2 = MLD1 + X_VP1
                            End If
                        ' For types 3 and 4, the straight test always uses a single cover,
                        ' whatever top bars are present.
                        Case 3, 4
                            If SuportSize2 >= VTm * S_Fi + SYS_Bar_Ao1 Then
                                X_VT1 = XR_Node(N_Span) - VTm * S_Fi
                                t_Bar.F_Shape.A_Type = 1
                                t_Bar.F_Shape.B_X1 = X_VT1
                                t_Bar.F_Shape.G_Xt1 = X_VT1
                            Else
                                'Tìm toa do du phong !
                                X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + SYS_Bar_Ao1)

                                If bL1 = False Or (X_VP1 + d_Tii <= Span_List(N_Span + 1).B_Section.B_H - 3 * SYS_Bar_Ao1) Then
                                    X_VT1 = XL_Node(N_Span) + SYS_Bar_Ao1
                                    t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + SYS_Bar_Ao
                                    t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + SYS_Bar_Ao)
                                Else
                                    X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 2 * SYS_Bar_Ao1)
                                    If bL4 = False Or (X_VP1 + d_TAdd_Left <= Span_List(N_Span + 1).B_Section.B_H - 4 * SYS_Bar_Ao1) Then
                                        X_VT1 = XL_Node(N_Span) + 2 * SYS_Bar_Ao1
                                        t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 2 * SYS_Bar_Ao
                                        t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 2 * SYS_Bar_Ao)
                                    Else
                                        X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 3 * SYS_Bar_Ao1)
                                        If bL6 = False Or (X_VP1 + d_TAdd_Right <= Span_List(N_Span + 1).B_Section.B_H - 5 * SYS_Bar_Ao1) Then
                                            X_VT1 = XL_Node(N_Span) + 3 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 3 * SYS_Bar_Ao
                                            t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 3 * SYS_Bar_Ao)
                                        Else
                                            X_VP1 = Round_50(VTm * S_Fi - SuportSize2 + 4 * SYS_Bar_Ao1)
                                            X_VT1 = XL_Node(N_Span) + 4 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + 4 * SYS_Bar_Ao
                                            t_Bar.F_Shape.I_L1 = Round_50(VTm * S_Fi - SuportSize2 + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' For types 3 and 4 only, the leg is capped at B_H less four
                                ' covers. The recorded I_L1 is capped in the same way, using
                                ' SYS_Bar_Ao.
                                If X_VP1 > Span_List(N_Span + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                    X_VP1 = Span_List(N_Span + 1).B_Section.B_H - 4 * SYS_Bar_Ao1
                                    t_Bar.F_Shape.I_L1 = Span_List(N_Span + 1).B_Section.B_H - 4 * SYS_Bar_Ao
                                End If
                                t_Bar.F_Shape.A_Type = 2
                                t_Bar.F_Shape.B_X1 = X_VT1
                                t_Bar.F_Shape.E_Y2 = MLD1 + X_VP1
                            End If
                        ' Types 5 and 6 always get a straight start one cover inside the left
                        ' node, with no anchorage test.
                        Case 5, 6
                            X_VT1 = XL_Node(N_Span) + SYS_Bar_Ao1
                            t_Bar.F_Shape.A_Type = 1
                            t_Bar.F_Shape.B_X1 = X_VT1
                            t_Bar.F_Shape.G_Xt1 = XL_Node(N_Span) + SYS_Bar_Ao
                    End Select

                Else
                    ' The bar can extend past the node, so it gets a straight anchorage of
                    ' VTm*S_Fi measured back from the node's right face.
                    X_VT1 = XR_Node(N_Span) - VTm * S_Fi
                    t_Bar.F_Shape.A_Type = 1
                    t_Bar.F_Shape.B_X1 = X_VT1
                    t_Bar.F_Shape.G_Xt1 = X_VT1

                End If
            End If

            ' Flags and leg lengths are reset so that bars found for the start node cannot affect
            ' the end-node checks.
            bL1 = False : bL4 = False : bL6 = False
            d_Tii = 0 : d_TAdd_Left = 0 : d_TAdd_Right = 0
            ' This mirrors the start lookup, but matches on the end node and takes the top bar's
            ' right leg J_L2.
            For i4 As Integer = 1 To Bar_Main_Top_Num
                Dim r_Bar As Bar_Main_Info = Bar_Main_Top_List(i4)
                If t_Bar.E_ENode = r_Bar.E_ENode Then
                    d_Tii = r_Bar.F_Shape.J_L2 : bL1 = True
                    Exit For
                End If
            Next

            ' Only additional top bars of end type 2 ending at this node count. The last match in
            ' the list fills each slot.
            For i51 As Integer = 1 To Bar_Add_Top_Num
                Dim r_Bar As Bar_Add_Info = Bar_Add_Top_List(i51)
                If t_Bar.E_ENode = r_Bar.G_ENode And r_Bar.H_EType = 2 And r_Bar.D_Loc = 2 Then
                    d_TAdd_Left = r_Bar.I_Shape.J_L2 : bL4 = True
                End If

                If t_Bar.E_ENode = r_Bar.G_ENode And r_Bar.H_EType = 2 And r_Bar.D_Loc = 3 Then
                    d_TAdd_Right = r_Bar.I_Shape.J_L2 : bL6 = True
                End If
            Next

            ' The extra multiplier at this end comes from the C_ENode bottom entry of the end
            ' node's Rebar_List record.
            If Rebar_List(N_Enode).C_ENode.B_Bottom.E_k = 0 Then
                D_Add_Left = 0
            Else
                D_Add_Left = SYS_Bar_Lo_Add
            End If
            Dim SuportSize3 As Decimal
            ' VTm is not reset before this Select. For types 5, 6 or any unlisted type, it keeps
            ' the left end's value, and SuportSize3 stays 0.
            Select Case Support_List(N_Enode).A_Type
                Case 1, 7
                    VTm = SYS_Bar_Loc_Bottom + D_Add_Left
                    SuportSize3 = Support_List(N_Enode).B_Section.A_B
                Case 2, 3
                    VTm = SYS_Bar_Lov_Bottom + D_Add_Left
                    SuportSize3 = Support_List(N_Enode).B_Section.A_B
                Case 4
                    VTm = SYS_Bar_Lod_Bottom + D_Add_Left
                    SuportSize3 = Support_List(N_Enode).B_Section.A_B
                Case 5

                Case 6

            End Select

            ' Mode 2 mirrors the left end, one cover inside the right face. A_Type is left as the
            ' start end set it.
            If SYS_CACH_TINH_NEO = 2 Then
                t_Bar.F_Shape.C_X2 = XR_Node(N_Enode) - SYS_Bar_Ao1
                t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - SYS_Bar_Ao
            Else
                ' The right end follows the same steps as the left, with directions reversed: the
                ' anchorage runs rightward from the node's left face, and bends step leftward from
                ' its right face.
                If Check_Can_Extend_Bottom_RightNode(N_Enode) = False Then

                    Select Case Support_List(N_Enode).A_Type
                        ' The tiered width thresholds are the same as at the start node, using
                        ' SuportSize3 and the bars found at the end node.
                        Case 1, 2, 7
                            'neu nut giua khong co thep Bat dau
                            If ((bL1 = False And SuportSize3 >= VTm * S_Fi + SYS_Bar_Ao1) Or (bL1 = True And bL4 = False And bL6 = False And SuportSize3 >= VTm * S_Fi + 2 * SYS_Bar_Ao1) Or (bL1 = True And bL4 = True And bL6 = False And SuportSize3 >= VTm * S_Fi + 3 * SYS_Bar_Ao1) Or (bL1 = True And bL6 = True And SuportSize3 >= VTm * S_Fi + 4 * SYS_Bar_Ao1)) Then
                                ' For a straight end, the bar stops VTm*S_Fi past the node's left
                                ' face.
                                X_VT1 = XL_Node(N_Enode) + VTm * S_Fi
                                t_Bar.F_Shape.C_X2 = X_VT1
                                t_Bar.F_Shape.H_Xt2 = X_VT1
                            Else
                                'Tìm toa do du phong !
                                X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + SYS_Bar_Ao1)

                                ' Section height here comes from Span_List(N_Enode). For a bar
                                ' whose end node is N_Span + 1, this is the same span used for
                                ' MLD1.
                                If bL1 = False Or (X_VP1 + d_Tii <= Span_List(N_Enode).B_Section.B_H - 3 * SYS_Bar_Ao1) Then
                                    X_VT1 = XR_Node(N_Enode) - SYS_Bar_Ao1
                                    t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - SYS_Bar_Ao
                                    t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + SYS_Bar_Ao)
                                Else
                                    X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 2 * SYS_Bar_Ao1)
                                    If bL4 = False Or (X_VP1 + d_TAdd_Left <= Span_List(N_Enode).B_Section.B_H - 4 * SYS_Bar_Ao1) Then
                                        X_VT1 = XR_Node(N_Enode) - 2 * SYS_Bar_Ao1
                                        t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 2 * SYS_Bar_Ao
                                        t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 2 * SYS_Bar_Ao)
                                    Else
                                        X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 3 * SYS_Bar_Ao1)
                                        If bL6 = False Or (X_VP1 + d_TAdd_Right <= Span_List(N_Enode).B_Section.B_H - 5 * SYS_Bar_Ao1) Then
                                            X_VT1 = XR_Node(N_Enode) - 3 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 3 * SYS_Bar_Ao
                                            t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 3 * SYS_Bar_Ao)
                                        Else
                                            X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 4 * SYS_Bar_Ao1)
                                            X_VT1 = XR_Node(N_Enode) - 4 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 4 * SYS_Bar_Ao
                                            t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' A_Type is incremented rather than set. A straight start (1)
                                ' becomes 2, and a bent start (2) becomes 3. F_Y3 also measures up
                                ' from the start-end Y.
                                t_Bar.F_Shape.A_Type += 1
                                t_Bar.F_Shape.C_X2 = X_VT1
                                t_Bar.F_Shape.F_Y3 = MLD1 + X_VP1
                            End If
                        ' As at the start, types 3 and 4 test with a single cover only.
                        Case 3, 4
                            If (SuportSize3 >= VTm * S_Fi + SYS_Bar_Ao1) Then
                                X_VT1 = XL_Node(N_Enode) + VTm * S_Fi
                                t_Bar.F_Shape.C_X2 = X_VT1
                                t_Bar.F_Shape.H_Xt2 = X_VT1
                            Else
                                'Tìm toa do du phong !
                                X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + SYS_Bar_Ao1)

                                If bL1 = False Or (X_VP1 + d_Tii <= Span_List(N_Enode).B_Section.B_H - 3 * SYS_Bar_Ao1) Then
                                    X_VT1 = XR_Node(N_Enode) - SYS_Bar_Ao1
                                    t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - SYS_Bar_Ao
                                    t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + SYS_Bar_Ao)
                                Else
                                    X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 2 * SYS_Bar_Ao1)
                                    If bL4 = False Or (X_VP1 + d_TAdd_Left <= Span_List(N_Enode).B_Section.B_H - 4 * SYS_Bar_Ao1) Then
                                        X_VT1 = XR_Node(N_Enode) - 2 * SYS_Bar_Ao1
                                        t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 2 * SYS_Bar_Ao
                                        t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 2 * SYS_Bar_Ao)
                                    Else
                                        X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 3 * SYS_Bar_Ao1)
                                        If bL6 = False Or (X_VP1 + d_TAdd_Right <= Span_List(N_Enode).B_Section.B_H - 5 * SYS_Bar_Ao1) Then
                                            X_VT1 = XR_Node(N_Enode) - 3 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 3 * SYS_Bar_Ao
                                            t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 3 * SYS_Bar_Ao)
                                        Else
                                            X_VP1 = Round_50(VTm * S_Fi - SuportSize3 + 4 * SYS_Bar_Ao1)
                                            X_VT1 = XR_Node(N_Enode) - 4 * SYS_Bar_Ao1
                                            t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - 4 * SYS_Bar_Ao
                                            t_Bar.F_Shape.J_L2 = Round_50(VTm * S_Fi - SuportSize3 + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' The same cap as at the start: the leg is limited to B_H less
                                ' four covers of the end-node span.
                                If X_VP1 > Span_List(N_Enode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                    X_VP1 = Span_List(N_Enode).B_Section.B_H - 4 * SYS_Bar_Ao1
                                    t_Bar.F_Shape.J_L2 = Span_List(N_Enode).B_Section.B_H - 4 * SYS_Bar_Ao
                                End If
                                t_Bar.F_Shape.A_Type += 1
                                t_Bar.F_Shape.C_X2 = X_VT1
                                t_Bar.F_Shape.F_Y3 = MLD1 + X_VP1
                            End If
                        ' Types 5 and 6 end one cover inside the node's right face, and A_Type is
                        ' unchanged.
                        Case 5, 6
                            X_VT1 = XR_Node(N_Enode) - SYS_Bar_Ao1
                            t_Bar.F_Shape.C_X2 = X_VT1
                            t_Bar.F_Shape.H_Xt2 = XR_Node(N_Enode) - SYS_Bar_Ao
                    End Select
                Else
                    ' The bar can extend past the end node, so the straight anchorage of VTm*S_Fi
                    ' runs from the node's left face.
                    X_VT1 = XL_Node(N_Enode) + VTm * S_Fi
                    t_Bar.F_Shape.C_X2 = X_VT1
                    t_Bar.F_Shape.H_Xt2 = X_VT1
                End If
            End If

            ' This writes the shaped copy back, so later readers of the bottom list see the new
            ' F_Shape.
            Bar_Main_Bottom_List(i) = t_Bar
        Next
    End Sub

#End Region

End Module
