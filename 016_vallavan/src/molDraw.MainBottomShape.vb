' Computes the end geometry of each main bottom bar in Bar_Main_Bottom_List, choosing at each end
' between a straight anchorage and an upturned hook. The left end is worked out from the bar's
' start node and the right end from its end node. Each end uses the support type and width at that
' node, the span section height, and the top bars that end at the same node. Because this reads
' the F_Shape and I_Shape lengths of the top bars, those shapes need current values before this
' runs. Hooked ends step inward by one to four cover offsets so their vertical legs stay clear of
' the top-bar hooks, and the results go into the bar's F_Shape before the record is stored back in
' the list.
Imports Excel = Microsoft.Office.Interop.Excel
Imports ACadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Partial Module molDraw
    ''' <summary>
    ''' Works entirely on module-level lists and SYS_ settings and takes no arguments; bars are
    ''' processed from index 1 to Bar_Main_Bottom_Num.
    ''' </summary>
    Sub Bar_Main_Bottom_Shaped()
        Dim n_Main As Integer = Bar_Main_Bottom_Num
        Dim i As Integer
        Dim loai2, dem As Integer
        ' L12, L22 and L21 hold the hook lengths of the top bars found at the current node, and
        ' L11 is this bar's own upturn; L1 and L2 are the resulting end X coordinates.
        Dim Ao1, L1, L11, L12, L2, L21, L22, Y1, Y2, Y3, X1, X2 As Decimal
        ' These are Object, so arithmetic such as Lov * Fi is resolved at run time.
        Dim Fi, Quantity, SNode, ENode As Object
        Dim C As Bar_Main_Info
        Dim x_Top_T, x_Top_C, x_Top_P As Boolean
        Dim phuong_phap, CachDic As Integer
        Dim Lo_Add, Lov As Integer
        Dim A_B, AoD, Lod As Decimal
        For i = 1 To n_Main
            ' C is filled in below and written back to slot i at the end of the loop body.
            C = Bar_Main_Bottom_List(i)
            Fi = C.B_Fi
            Quantity = C.C_Quantity
            SNode = C.D_SNode
            ENode = C.E_ENode
            'Tính toán chiều dài thép thanh 
            x_Top_T = False
            ' Finds the first main top bar that starts at the same node; its left hook length I_L1
            ' becomes L12 and marks that a top main bar is present.
            For dem = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(dem)
                    If C.D_SNode = .D_SNode Then
                        L12 = .F_Shape.I_L1 : x_Top_T = True : Exit For
                    End If
                End With
            Next
            x_Top_C = False : x_Top_P = False
            ' Additional top bars only count when their start type is 2; Loc 2 and Loc 3 are
            ' tracked separately, and with no Exit For the last matching bar of each location
            ' wins.
            For dem = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(dem)
                    If C.D_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 2 Then
                        L22 = .I_Shape.I_L1 : x_Top_C = True
                    End If
                    If C.D_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 3 Then
                        L21 = .I_Shape.I_L1 : x_Top_P = True
                    End If
                End With

            Next

            ' Bottom-bar level for the bar, taken from the section at index SNode+1 as its D_Dy
            ' less its height plus the cover SYS_Bar_Ao1; the right-end hook height is also
            ' measured from this value.
            Y1 = Span_List(SNode + 1).B_Section.D_Dy - Span_List(SNode + 1).B_Section.B_H + SYS_Bar_Ao1

            C.F_Shape.D_Y1 = Y1
            ' The extra anchorage SYS_Bar_Lo_Add applies only when the bottom E_k value at this
            ' start node is nonzero.
            If Rebar_List(SNode + 1).A_SNode.B_Bottom.E_k = 0 Then
                Lo_Add = 0
            Else
                Lo_Add = SYS_Bar_Lo_Add
            End If
            Lov = SYS_Bar_Lov_Bottom + Lo_Add
            ' Picks the anchorage multiplier by support type and reads the support width A_B;
            ' types 5 and 6 keep the default Lov and leave A_B as it was, and their branch below
            ' does not use either.
            Select Case Support_List(SNode).A_Type
                Case 1, 7
                    Lov = SYS_Bar_Loc_Bottom + Lo_Add
                    A_B = Support_List(SNode).B_Section.A_B
                Case 2, 3
                    Lov = SYS_Bar_Lov_Bottom + Lo_Add
                    A_B = Support_List(SNode).B_Section.A_B
                Case 4
                    Lov = SYS_Bar_Lod_Bottom + Lo_Add
                    A_B = Support_List(SNode).B_Section.A_B
                Case 5
                Case 6
            End Select

            ' With SYS_CACH_TINH_NEO = 2 no anchorage check is made: the bar is straight and
            ' starts one cover in from the node's left face.
            If SYS_CACH_TINH_NEO = 2 Then
                C.F_Shape.A_Type = 1
                C.F_Shape.B_X1 = XL_Node(SNode) + SYS_Bar_Ao1
                C.F_Shape.G_Xt1 = XL_Node(SNode) + SYS_Bar_Ao
            Else
                ' When the bar cannot run on past the left node, the support width decides between
                ' a straight anchorage and a hook; otherwise the straight branch at the end
                ' applies.
                If Check_Can_Extend_Bottom_LeftNode(SNode) = False Then
                    Select Case Support_List(SNode).A_Type
                        Case 1, 2, 7
                            ' The support must hold Lov*Fi plus one cover per layer already at
                            ' this node: 1 with no top main bar, 2 with a top main bar, 3 when a
                            ' Loc 2 bar is added, 4 when a Loc 3 bar is present. Example: Lov*Fi =
                            ' 700, SYS_Bar_Ao1 = 40, A_B = 800 and only a top main bar gives 800
                            ' >= 780, so the bar is straight and starts at XR_Node - 700.
                            If (x_Top_T = False And A_B >= (Lov * Fi + SYS_Bar_Ao1)) Or (x_Top_T And Not x_Top_C And Not x_Top_P And A_B >= (Lov * Fi + 2 * SYS_Bar_Ao1)) Or (x_Top_T And x_Top_C And Not x_Top_P And A_B >= (Lov * Fi + 3 * SYS_Bar_Ao1)) Or (x_Top_T And x_Top_P And A_B >= (Lov * Fi + 4 * SYS_Bar_Ao1)) Then
                                L1 = XR_Node(SNode) - Lov * Fi
                                C.F_Shape.A_Type = 1
                                C.F_Shape.B_X1 = L1
                                C.F_Shape.G_Xt1 = L1
                            Else
                                ' The anchorage missing from the support is turned up as the hook
                                ' leg; with Lov*Fi = 700, A_B = 400 and SYS_Bar_Ao1 = 40 this is
                                ' Round_50(340).
                                L11 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao1)
                                ' The hook stays at the first cover position unless its leg plus
                                ' the top main bar's leg L12 would exceed the section height less
                                ' three covers. Each deeper tier moves one more cover inward and
                                ' allows one fewer cover of height, checking against L22 and then
                                ' L21.
                                If x_Top_T = False Or L11 + L12 <= Span_List(SNode + 1).B_Section.B_H - 3 * SYS_Bar_Ao1 Then
                                    L1 = XL_Node(SNode) + SYS_Bar_Ao1
                                    C.F_Shape.G_Xt1 = XL_Node(SNode) + SYS_Bar_Ao
                                    C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao)
                                Else
                                    L11 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao1)
                                    If x_Top_C = False Or L11 + L22 <= Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                        L1 = XL_Node(SNode) + 2 * SYS_Bar_Ao1
                                        C.F_Shape.G_Xt1 = XL_Node(SNode) + 2 * SYS_Bar_Ao
                                        C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao)
                                    Else
                                        L11 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao1)
                                        If x_Top_P = False Or L11 + L21 <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                            L1 = XL_Node(SNode) + 3 * SYS_Bar_Ao1
                                            C.F_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                            C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao)
                                        Else
                                            ' At the fourth tier no height check is made.
                                            L11 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao1)
                                            L1 = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                            C.F_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                            C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' Type 2 marks a hooked left end; E_Y2 is the top of the upturned
                                ' leg.
                                C.F_Shape.A_Type = 2
                                C.F_Shape.B_X1 = L1
                                C.F_Shape.E_Y2 = Y1 + L11
                            End If
                        ' For support types 3 and 4 a single cover is required, whatever top bars
                        ' are present.
                        Case 3, 4
                            If A_B >= (Lov * Fi + SYS_Bar_Ao1) Then
                                L1 = XR_Node(SNode) - Lov * Fi
                                C.F_Shape.A_Type = 1
                                C.F_Shape.B_X1 = L1
                                C.F_Shape.G_Xt1 = L1
                            Else
                                L11 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao1)
                                If x_Top_T = False Or L11 + L12 <= Span_List(SNode + 1).B_Section.B_H - 3 * SYS_Bar_Ao1 Then
                                    L1 = XL_Node(SNode) + SYS_Bar_Ao1
                                    C.F_Shape.G_Xt1 = XL_Node(SNode) + SYS_Bar_Ao
                                    C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao)
                                Else
                                    L11 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao1)
                                    If x_Top_C = False Or L11 + L22 <= Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                        L1 = XL_Node(SNode) + 2 * SYS_Bar_Ao1
                                        C.F_Shape.G_Xt1 = XL_Node(SNode) + 2 * SYS_Bar_Ao
                                        C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao)
                                    Else
                                        L11 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao1)
                                        If x_Top_P = False Or L11 + L21 <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                            L1 = XL_Node(SNode) + 3 * SYS_Bar_Ao1
                                            C.F_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                            C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao)
                                        Else
                                            L11 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao1)
                                            L1 = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                            C.F_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                            C.F_Shape.I_L1 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' For these support types the hook leg is capped at the section
                                ' height less four covers, and I_L1 is capped the same way using
                                ' SYS_Bar_Ao.
                                If L11 > (Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1) Then L11 = Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 : C.F_Shape.I_L1 = Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao
                                C.F_Shape.A_Type = 2
                                C.F_Shape.B_X1 = L1
                                C.F_Shape.E_Y2 = Y1 + L11
                            End If
                        ' Types 5 and 6 take no anchorage length and keep a straight bar starting
                        ' one cover inside the left face.
                        Case 5, 6
                            L1 = XL_Node(SNode) + SYS_Bar_Ao1
                            C.F_Shape.A_Type = 1
                            C.F_Shape.B_X1 = L1
                            C.F_Shape.G_Xt1 = XL_Node(SNode) + SYS_Bar_Ao
                    End Select
                Else
                    ' The bar is taken to continue past the node, so it only needs Lov*Fi measured
                    ' back from the node's right face.
                    L1 = XR_Node(SNode) - Lov * Fi
                    C.F_Shape.A_Type = 1
                    C.F_Shape.B_X1 = L1
                    C.F_Shape.G_Xt1 = L1
                End If

            End If

            'Tính toán chiều dài thép thanh 
            x_Top_T = False : x_Top_C = False : x_Top_P = False : L12 = 0 : L22 = 0 : L21 = 0
            ' The right end repeats the search against the end node, using the top bars' right
            ' hook length J_L2; the flags and lengths were cleared just above so values from the
            ' left end cannot leak in.
            For dem = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(dem)
                    If C.E_ENode = .E_ENode Then
                        L12 = .F_Shape.J_L2 : x_Top_T = True : Exit For
                    End If
                End With
            Next
            ' Matches additional top bars on their end node with end type 2, mirroring the
            ' start-node search.
            For dem = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(dem)
                    If C.E_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 2 Then
                        L22 = .I_Shape.J_L2 : x_Top_C = True
                    End If
                    If C.E_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 3 Then
                        L21 = .I_Shape.J_L2 : x_Top_P = True
                    End If
                End With
            Next
            ' For the right end the Rebar_List entry is read at ENode itself, not ENode+1, and so
            ' is the section in Span_List below.
            If Rebar_List(ENode).C_ENode.B_Bottom.E_k = 0 Then
                Lo_Add = 0
            Else
                Lo_Add = SYS_Bar_Lo_Add
            End If
            Lov = SYS_Bar_Lov_Bottom + Lo_Add
            ' Same support-type table as the left end, applied at the end node.
            Select Case Support_List(ENode).A_Type
                Case 1, 7
                    Lov = SYS_Bar_Loc_Bottom + Lo_Add
                    A_B = Support_List(ENode).B_Section.A_B
                Case 2, 3
                    Lov = SYS_Bar_Lov_Bottom + Lo_Add
                    A_B = Support_List(ENode).B_Section.A_B
                Case 4
                    Lov = SYS_Bar_Lod_Bottom + Lo_Add
                    A_B = Support_List(ENode).B_Section.A_B
                Case 5
                Case 6
            End Select
            ' A_Type is left at the value set for the left end, so under this method the bar stays
            ' straight.
            If SYS_CACH_TINH_NEO = 2 Then
                C.F_Shape.C_X2 = XR_Node(ENode) - SYS_Bar_Ao1
                C.F_Shape.H_Xt2 = XR_Node(ENode) - SYS_Bar_Ao
            Else
                ' Mirrors the left-end logic: straight ends measure from the node's left face to
                ' the right, and hooks step leftward from its right face.
                If Check_Can_Extend_Bottom_RightNode(ENode) = False Then
                    Select Case Support_List(ENode).A_Type
                        Case 1, 2, 7
                            ' Same layer-based width test as the left end; when it passes, the bar
                            ' stops Lov*Fi past the node's left face.
                            If (x_Top_T = False And A_B >= (Lov * Fi + SYS_Bar_Ao1)) Or (x_Top_T And Not x_Top_C And Not x_Top_P And A_B >= (Lov * Fi + 2 * SYS_Bar_Ao1)) Or (x_Top_T And x_Top_C And Not x_Top_P And A_B >= (Lov * Fi + 3 * SYS_Bar_Ao1)) Or (x_Top_T And x_Top_P And A_B >= (Lov * Fi + 4 * SYS_Bar_Ao1)) Then
                                L2 = XL_Node(ENode) + Lov * Fi
                                C.F_Shape.C_X2 = L2
                                C.F_Shape.H_Xt2 = L2
                            Else
                                ' Hook tiers use the same height limits as the left end, checked
                                ' against the top bars' right-hook lengths.
                                L11 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao1)
                                If x_Top_T = False Or L11 + L12 <= Span_List(ENode).B_Section.B_H - 3 * SYS_Bar_Ao1 Then
                                    L2 = XR_Node(ENode) - SYS_Bar_Ao1
                                    C.F_Shape.H_Xt2 = XR_Node(ENode) - SYS_Bar_Ao
                                    C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao)
                                Else
                                    L11 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao1)
                                    If x_Top_C = False Or L11 + L22 <= Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                        L2 = XR_Node(ENode) - 2 * SYS_Bar_Ao1
                                        C.F_Shape.H_Xt2 = XR_Node(ENode) - 2 * SYS_Bar_Ao
                                        C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao)
                                    Else
                                        L11 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao1)
                                        If x_Top_P = False Or L11 + L21 <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                            L2 = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                            C.F_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                            C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao)
                                        Else
                                            L11 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao1)
                                            L2 = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                            C.F_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                            C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' Adds one for a hooked right end rather than assigning. A bar
                                ' with a straight left end becomes 2 and one with a hooked left
                                ' end becomes 3, so 2 alone does not show which end is hooked.
                                C.F_Shape.A_Type += 1
                                C.F_Shape.C_X2 = L2
                                ' The right hook's top is measured from the same Y1 computed for
                                ' the left end.
                                C.F_Shape.F_Y3 = Y1 + L11
                            End If
                        Case 3, 4
                            ' For types 3 and 4 the test again ignores the top bars present.
                            If A_B >= (Lov * Fi + SYS_Bar_Ao1) Then
                                L2 = XL_Node(ENode) + Lov * Fi
                                C.F_Shape.C_X2 = L2
                                C.F_Shape.H_Xt2 = L2
                            Else
                                L11 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao1)
                                If x_Top_T = False Or L11 + L12 <= Span_List(ENode).B_Section.B_H - 3 * SYS_Bar_Ao1 Then
                                    L2 = XR_Node(ENode) - SYS_Bar_Ao1
                                    C.F_Shape.H_Xt2 = XR_Node(ENode) - SYS_Bar_Ao
                                    C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + SYS_Bar_Ao)
                                Else
                                    L11 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao1)
                                    If x_Top_C = False Or L11 + L22 <= Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                        L2 = XR_Node(ENode) - 2 * SYS_Bar_Ao1
                                        C.F_Shape.H_Xt2 = XR_Node(ENode) - 2 * SYS_Bar_Ao
                                        C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 2 * SYS_Bar_Ao)
                                    Else
                                        L11 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao1)
                                        If x_Top_P = False Or L11 + L21 <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                            L2 = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                            C.F_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                            C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 3 * SYS_Bar_Ao)
                                        Else
                                            L11 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao1)
                                            L2 = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                            C.F_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                            C.F_Shape.J_L2 = Round_50(Lov * Fi - A_B + 4 * SYS_Bar_Ao)
                                        End If
                                    End If
                                End If
                                ' Same cap as the left end, limiting both L11 and J_L2 for these
                                ' support types.
                                If L11 > (Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1) Then L11 = Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1 : C.F_Shape.J_L2 = Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao
                                C.F_Shape.A_Type += 1
                                C.F_Shape.C_X2 = L2
                                C.F_Shape.F_Y3 = Y1 + L11
                            End If
                        ' Types 5 and 6 end straight, one cover inside the node's right face.
                        Case 5, 6
                            L2 = XR_Node(ENode) - SYS_Bar_Ao1
                            C.F_Shape.C_X2 = L2
                            C.F_Shape.H_Xt2 = XR_Node(ENode) - SYS_Bar_Ao
                    End Select
                Else
                    ' The bar continues past the end node, so it only runs Lov*Fi beyond the
                    ' node's left face.
                    L2 = XL_Node(ENode) + Lov * Fi
                    C.F_Shape.C_X2 = L2
                    C.F_Shape.H_Xt2 = L2
                End If
            End If

            ' Stores the computed shape back so later readers of Bar_Main_Bottom_List see the new
            ' geometry.
            Bar_Main_Bottom_List(i) = C
        Next

    End Sub

End Module
