' Builds a per-span summary of top and bottom reinforcement and drives the complete drawing of one
' beam. Get_Rebar_List treats span S as running from node S-1 to node S. For each span it copies
' the C_Quantity and B_Fi of the first qualifying main bar and additional bar into the start,
' middle and end positions of Rebar_List(S). The ReList routines sort the shared additional-bar
' lists in place. Because Get_Rebar_List keeps only the first match, that list order decides which
' bar is recorded when several qualify. Draw_Full_Beam_Ex reorders the lists, shapes and names the
' bars, then draws everything from the origin (Xo, Yo). All lists, counts and limits are
' module-level and indexed from 1.
Partial Module molDraw

    ''' <summary>
    ''' Fills Rebar_List(1..Span_Num) from the main and additional bar lists. Main bars go into
    ''' A_n/B_i. Additional bars with D_Loc 1, 2 and 3 go into C_m/D_j, E_k/F_t and G_k3/H_t3. Every
    ''' search loop stops at its first match, so a later bar that also qualifies is ignored.
    ''' </summary>
    Sub Get_Rebar_List()
        Dim temp As Beam_Rebar_Info
        Dim I As Integer
        ' Resets each span entry to the default Beam_Rebar_Info value, so any position that no bar
        ' matches keeps default fields rather than data from an earlier call. Entry 0 is not
        ' touched.
        For I = 1 To Span_Num
            Rebar_List(I) = temp
        Next
        'Main Bars Bot
        For S = 1 To Span_Num
            For I = 1 To Bar_Main_Bottom_Num
                With Bar_Main_Bottom_List(I)
                    ' A bar covers span S when it starts at or before node S-1 and ends at or
                    ' after node S. For example, a bar from node 0 to node 2 matches S=1 and S=2
                    ' but not S=3.
                    If .D_SNode <= S - 1 And .E_ENode >= S Then
                        Rebar_List(S).A_SNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(S).A_SNode.B_Bottom.B_i = .B_Fi
                        Rebar_List(S).B_MNode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(S).B_MNode.B_Bottom.B_i = .B_Fi
                        Rebar_List(S).C_ENode.B_Bottom.A_n = .C_Quantity
                        Rebar_List(S).C_ENode.B_Bottom.B_i = .B_Fi

                        ' Only the inner bar loop is left; the outer span loop goes on to the next
                        ' S.
                        Exit For
                    End If
                End With
            Next

            'Add Bottom a
            For I = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(I)
                    If .D_Loc = 1 Then
                        ' Location-1 bottom bars use the same full-span test as main bars and are
                        ' copied to all three positions.
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            Rebar_List(S).A_SNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(S).A_SNode.B_Bottom.D_j = .B_Fi
                            Rebar_List(S).B_MNode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(S).B_MNode.B_Bottom.D_j = .B_Fi
                            Rebar_List(S).C_ENode.B_Bottom.C_m = .C_Quantity
                            Rebar_List(S).C_ENode.B_Bottom.D_j = .B_Fi

                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Bottom a
            For I = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(I)
                    If .D_Loc = 2 Then
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            ' The middle of the span always gets a covering location-2 bar. The
                            ' start and end positions depend on whether the bar stops at that
                            ' node.
                            Rebar_List(S).B_MNode.B_Bottom.E_k = .C_Quantity
                            Rebar_List(S).B_MNode.B_Bottom.F_t = .B_Fi
                            ' If the bar starts exactly at node S-1, the start position records it
                            ' only when F_SType is 2. For example, with E_SNode=1 and F_SType=1,
                            ' span 2 gets no start value, but span 3 does because its start node 2
                            ' is inside the bar.
                            If .E_SNode = S - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(S).A_SNode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(S).A_SNode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(S).A_SNode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(S).A_SNode.B_Bottom.F_t = .B_Fi
                            End If

                            ' The end position follows the same rule. A bar ending exactly at node
                            ' S is recorded there only when H_EType is 2.
                            If .G_ENode = S Then
                                If .H_EType = 2 Then
                                    Rebar_List(S).C_ENode.B_Bottom.E_k = .C_Quantity
                                    Rebar_List(S).C_ENode.B_Bottom.F_t = .B_Fi
                                End If
                            Else
                                Rebar_List(S).C_ENode.B_Bottom.E_k = .C_Quantity
                                Rebar_List(S).C_ENode.B_Bottom.F_t = .B_Fi
                            End If

                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Bottom a
            For I = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(I)
                    If .D_Loc = 3 Then
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            ' Location-3 bottom bars follow the same start, middle and end rules
                            ' as location 2, writing G_k3/H_t3 instead.
                            Rebar_List(S).B_MNode.B_Bottom.G_k3 = .C_Quantity
                            Rebar_List(S).B_MNode.B_Bottom.H_t3 = .B_Fi
                            If .E_SNode = S - 1 Then
                                If .F_SType = 2 Then
                                    Rebar_List(S).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(S).A_SNode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(S).A_SNode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(S).A_SNode.B_Bottom.H_t3 = .B_Fi
                            End If

                            If .G_ENode = S Then
                                If .H_EType = 2 Then
                                    Rebar_List(S).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                    Rebar_List(S).C_ENode.B_Bottom.H_t3 = .B_Fi
                                End If
                            Else
                                Rebar_List(S).C_ENode.B_Bottom.G_k3 = .C_Quantity
                                Rebar_List(S).C_ENode.B_Bottom.H_t3 = .B_Fi
                            End If

                            Exit For
                        End If
                    End If
                End With
            Next

            'Main Bars Top
            For I = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(I)
                    ' Main top bars use the same full-span coverage test as main bottom bars and
                    ' fill all three positions.
                    If .D_SNode <= S - 1 And .E_ENode >= S Then
                        Rebar_List(S).A_SNode.A_Top.A_n = .C_Quantity
                        Rebar_List(S).A_SNode.A_Top.B_i = .B_Fi
                        Rebar_List(S).B_MNode.A_Top.A_n = .C_Quantity
                        Rebar_List(S).B_MNode.A_Top.B_i = .B_Fi
                        Rebar_List(S).C_ENode.A_Top.A_n = .C_Quantity
                        Rebar_List(S).C_ENode.A_Top.B_i = .B_Fi

                        Exit For
                    End If
                End With
            Next

            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 1 Then
                        ' And binds tighter than Or, so the test reads: start ≤ S-1 and (end >
                        ' S-1, or end = S-1 with H_EType 1). For example, a bar from node 0 to
                        ' node 1 with H_EType 1 fills the start position of span 2; with H_EType 2
                        ' it does not.
                        If .E_SNode <= S - 1 And (.G_ENode > S - 1 Or .G_ENode = S - 1 And .H_EType = 1) Then
                            Rebar_List(S).A_SNode.A_Top.C_m = .C_Quantity
                            Rebar_List(S).A_SNode.A_Top.D_j = .B_Fi

                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 2 Then
                        If .E_SNode <= S - 1 And (.G_ENode > S - 1 Or .G_ENode = S - 1 And .H_EType = 1) Then
                            Rebar_List(S).A_SNode.A_Top.E_k = .C_Quantity
                            Rebar_List(S).A_SNode.A_Top.F_t = .B_Fi

                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 3 Then
                        If .E_SNode <= S - 1 And (.G_ENode > S - 1 Or .G_ENode = S - 1 And .H_EType = 1) Then
                            Rebar_List(S).A_SNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(S).A_SNode.A_Top.H_t3 = .B_Fi

                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 1 Then
                        ' Mirror of the start-node test for node S. The bar must end at or after S
                        ' and start before S, or start exactly at S with F_SType 1.
                        If .G_ENode >= S And (.E_SNode < S Or .E_SNode = S And .F_SType = 1) Then
                            Rebar_List(S).C_ENode.A_Top.C_m = .C_Quantity
                            Rebar_List(S).C_ENode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 2 Then
                        If .G_ENode >= S And (.E_SNode < S Or .E_SNode = S And .F_SType = 1) Then
                            Rebar_List(S).C_ENode.A_Top.E_k = .C_Quantity
                            Rebar_List(S).C_ENode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 3 Then
                        If .G_ENode >= S And (.E_SNode < S Or .E_SNode = S And .F_SType = 1) Then
                            Rebar_List(S).C_ENode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(S).C_ENode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next

            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 1 Then
                        ' The middle-of-span top positions need the bar to cover the whole span,
                        ' without the type exceptions used at the nodes.
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            Rebar_List(S).B_MNode.A_Top.C_m = .C_Quantity
                            Rebar_List(S).B_MNode.A_Top.D_j = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 2 Then
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            Rebar_List(S).B_MNode.A_Top.E_k = .C_Quantity
                            Rebar_List(S).B_MNode.A_Top.F_t = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
            'Add Top a
            For I = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(I)
                    If .D_Loc = 3 Then
                        If .E_SNode <= S - 1 And .G_ENode >= S Then
                            Rebar_List(S).B_MNode.A_Top.G_k3 = .C_Quantity
                            Rebar_List(S).B_MNode.A_Top.H_t3 = .B_Fi
                            Exit For
                        End If
                    End If
                End With
            Next
        Next
    End Sub
    ''' <summary>
    ''' The order of calls matters. The lists are sorted first, then bars are shaped, then named,
    ''' then drawn, then dimensioned and collected into sections and tables. Get_Y_Limit runs before
    ''' any drawing, and the Min_Y and Max_Y it relies on are read again at the end.
    ''' </summary>
    Sub Draw_Full_Beam_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal)

        ' Sorting comes first so that every later pass sees the additional bars in start-node
        ' order.
        ReList_Bar_Add_Bottom()
        ReList_Bar_Add_Top()

        Bar_Main_Top_Shaped()
        Bar_Add_Top_Shaped()

        Bar_Main_Bottom_Shaped()
        Bar_Add_Bottom_Shaped()

        Bar_Typical_Mid_Shaped()
        Bar_Typical_Top_Shaped()

        Bar_Main_Bottom_Named()
        Bar_Add_Bottom_Named()

        Bar_Main_Top_Named()
        Bar_Add_Top_Named()
        Bar_Typical_Top_Named()

        Stirrup_Named_Shaped()
        Hungbar_Named_Shaped()
        Bar_Typical_Mid_Named()

        CONKE_Shaped_Named()
        ' The vertical limits are set here, before the geometry calls that receive the same
        ' origin.
        Get_Y_Limit(Yo)
        Draw_Axis(Xo, Yo)
        Draw_Norlazo_Dam(Xo, Yo)
        Draw_Span(Xo, Yo, General_Info.D_EL)
        Draw_Support(Xo, Yo)


        Draw_Bar_Main_Bottom(Xo, Yo)
        Draw_Bar_Add_Bottom(Xo, Yo)
        Draw_Bar_Main_Top(Xo, Yo)
        Draw_Bar_Add_Top(Xo, Yo)
        Draw_Bar_Typical_Top(Xo, Yo)
        Draw_Stirrup(Xo, Yo)
        Draw_Hungbar(Xo, Yo)

        Draw_Bar_Typical_Mid(Xo, Yo)

        Draw_End_Steel_Note(Xo, Yo)
        Draw_Top_Dim(Xo, Yo)
        Draw_Stirrup_Dim(Xo, Yo)

        Draw_CosCD(Xo, Yo)

        Section_Collected(Xo, Yo)
        Draw_Section_Label(Xo, Yo)

        Draw_Section(Xo, Yo)
        Thong_Ke_Collected(Xo, Yo)
        ' Places the beam title, underlined by the %%u text code, with the trimmed label and
        ' quantity. It sits 1000 units right of Xo and 15.2 small text heights below Min_Y, so it
        ' falls under everything drawn above.
        molDraw_ORG.Add_Text_L_BIGText_with_Layer(Xo + 1000, CDbl(Min_Y) - 15.2 * CDbl(SYS_D_TextH_SM), "%%uKẾT CẤU DẦM " & General_Info.A_Label.Trim & "(SL: " & General_Info.C_Quantity & ")", LA_TEXT)
        ' Example: with Max_Y=100, Min_Y=-50 and a scale factor of 10, Delta_H = 2*150*10 + 5000 =
        ' 8000.
        Delta_H = 2 * (Max_Y - Min_Y) * SYS_Draw_Scale_factor + 5000
    End Sub
    ''' <summary>
    ''' Exchange sort over every pair I&lt;J, swapping whenever the entry at J should come first.
    ''' The result is ascending E_SNode, with D_Loc 1 bars moved ahead among bars that share a start
    ''' node. For example, [A(start 2), B(start 0, loc 3), C(start 0, loc 1)] ends as [C, B, A]. The
    ''' relative order of tied loc-1 bars is not kept.
    ''' </summary>
    Sub ReList_Bar_Add_Bottom()
        For I = 1 To Bar_Add_Bottom_Num - 1
            For J = I + 1 To Bar_Add_Bottom_Num
                Dim F As Bar_Add_Info = Bar_Add_Bottom_List(I)
                Dim G As Bar_Add_Info = Bar_Add_Bottom_List(J)
                Dim GanVT = False
                If F.E_SNode > G.E_SNode Then

                    GanVT = True
                End If
                ' Only G's location is checked here, so two location-1 bars with the same start
                ' node are also exchanged.
                If F.E_SNode = G.E_SNode And G.D_Loc = 1 Then

                    GanVT = True
                End If
                If GanVT Then
                    Bar_Add_Bottom_List(I) = G
                    Bar_Add_Bottom_List(J) = F
                End If

            Next

        Next
    End Sub
    ''' <summary>
    ''' Same exchange sort as the bottom list, with one extra tie rule for top bars.
    ''' </summary>
    Sub ReList_Bar_Add_Top()
        For I = 1 To Bar_Add_Top_Num - 1
            For J = I + 1 To Bar_Add_Top_Num
                Dim F As Bar_Add_Info = Bar_Add_Top_List(I)
                Dim G As Bar_Add_Info = Bar_Add_Top_List(J)
                Dim GanVT = False
                If F.E_SNode > G.E_SNode Then

                    GanVT = True
                End If
                If F.E_SNode = G.E_SNode And G.D_Loc = 1 Then

                    GanVT = True
                End If
                ' Among bars with the same start node and location, a bar with F_SType 1 is moved
                ' forward. The start-node searches in Get_Rebar_List therefore meet it first. The
                ' three rules are OR-ed, so any one of them is enough to swap.
                If F.E_SNode = G.E_SNode And F.D_Loc = G.D_Loc And G.F_SType = 1 Then

                    GanVT = True
                End If

                If GanVT Then
                    Bar_Add_Top_List(I) = G
                    Bar_Add_Top_List(J) = F
                End If

            Next

        Next
    End Sub


End Module
