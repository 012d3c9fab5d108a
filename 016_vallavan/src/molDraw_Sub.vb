' Works out the drawn geometry of each additional bottom bar and stores it in that bar's I_Shape
' record. For every entry of Bar_Add_Bottom_List it takes the bar diameter, start and end node,
' layer (D_Loc) and the end types F_SType and H_EType. From these it sets the shape type, the end
' coordinates X1/X2 and Xt1/Xt2, the layer level Y1 and, for bent ends, the leg tops Y2/Y3 and leg
' lengths L1/L2. It reads node coordinates, span sections, supports and the shapes already stored
' for main bottom, main top and additional top bars. Their values at call time decide the result,
' so those shapes should already be filled when this runs.
Imports sxcad.CADApp
Imports sxcad.CADDoc
Imports sxcad.CADDB
Imports sxcad.CADEd
Imports sxcad.CADGe
Imports sxcad.CADSys
Imports sxcad.CADRx
Imports sxcad.CADInteropServices
Imports sxcad.molConstant
Imports sxcad.molDefin
Imports sxcad.molStruct_Static
Imports sxcad.molStruct_Dynamic
Imports sxcad.molFunc
Imports sxcad.molFrmDimRebarSlab
Partial Module molDraw

#Region "BAR SHAPE BOTTOM - DẦM BÊN BỜ"
    ''' <summary>
    ''' Walks Bar_Add_Bottom_List from index 1 to Bar_Add_Bottom_Num. It fills each bar's I_Shape in
    ''' two passes: first the start end (X1 side), then the finish end (X2 side). The start pass
    ''' sets A_Type to 1 (straight) or 2 (bent). The finish pass adds 1 when its end is bent, so
    ''' A_Type ends as 1 plus the number of bent ends. The span the bar starts in is always indexed
    ''' SNode + 1 and the span it ends in is ENode.
    ''' </summary>
    Sub Bar_Add_Bottom_Shaped()
        Dim n As Integer
        Dim i As Integer
        Dim k As Integer
        ' X1_Mid holds the computed start x-coordinate and X2_Two the computed end x-coordinate
        ' before they are copied into I_Shape.
        Dim X1_Mid, X2_Two As Decimal
        ' Y1 is the level of the bar's layer. Y3 is the height of a bent anchorage leg above that
        ' level, so leg tops are stored as Y1 + Y3.
        Dim Y1, Y3 As Decimal

        ' Leg lengths of top bars anchored at the same support. They are used to check that an
        ' upward bottom leg and a downward top leg still fit within the section depth. L1 comes
        ' from a main top bar, L2 and L3 from additional top bars in layers 2 and 3.
        Dim L1_Add_Top, L2_Add_Top, L3_Add_Top As Decimal
        ' Each flag records whether the matching L value was found at the current support. When a
        ' flag is False the fit test against that top bar is skipped.
        Dim bL1_Add_Top As Boolean
        Dim bL2_Add_Top, bL3_Add_Top As Boolean
        Dim _Bar_Add_Bottom As Bar_Add_Info
        ' If Bar_Add_Bottom_Num is zero or less the loop body never runs and no list entry is
        ' touched.
        n = Bar_Add_Bottom_Num
        For i = 1 To n
            ' The bar is worked on through this local variable and stored back into slot i at the
            ' end of the iteration.
            _Bar_Add_Bottom = Bar_Add_Bottom_List(i)
            With _Bar_Add_Bottom
                ' Fi, Quantity, SNode and ENode are declared As Object. Expressions such as n_x *
                ' Fi, SNode + 1 and list indexing are therefore resolved at run time. Quantity is
                ' read but never used in the calculation.
                Dim Fi As Object = .B_Fi
                Dim Quantity As Object = .C_Quantity
                Dim SNode As Object = .E_SNode
                Dim ENode As Object = .G_ENode
                ' Extra number of bar diameters added to the development length. It is used only
                ' in the layer-1 weld branches.
                Dim Lo_Add As Integer
                'Kiem tra truong hop 2 dau dam
                If Rebar_List(SNode + 1).A_SNode.B_Bottom.E_k = 0 Then
                    Lo_Add = 0
                Else
                    Lo_Add = SYS_Bar_Lo_Add
                End If
                'Kiem tra vi tri thep phu
                Select Case .D_Loc
                    ' Layer 1 is the lowest additional-bar layer. A D_Loc value other than 1, 2 or
                    ' 3 matches no case, so I_Shape is written back exactly as it came in.
                    Case 1 'Vi tri 1 '(.D_Loc As Integer)1: Vị trí 1; 2: Vị trí 2; 3: Vị trí 3
                        ' The bar sits one SYS_Bar_Ao1 above the section soffit, taken as D_Dy -
                        ' B_H. For example D_Dy = 0, B_H = 600 and SYS_Bar_Ao1 = 40 give Y1 =
                        ' -560.
                        Y1 = Span_List(SNode + 1).B_Section.D_Dy - Span_List(SNode + 1).B_Section.B_H + SYS_Bar_Ao1
                        .I_Shape.D_Y1 = Y1
                        'X1
                        Select Case .F_SType '(.F_SType As Integer)1: Nối chồng; 2: Nối hàn; 
                            Case 1 'Nối chồng
                                ' Lap start: the bar begins inside span SNode + 1 at a fraction
                                ' 1/SYS_Bar_Div_Bottom of its clear span, measured from
                                ' XR_Node(SNode). For example, a clear span of 6000 with a divisor
                                ' of 4 gives 1500 before Round_50 is applied, added to
                                ' XR_Node(SNode). An F_SType outside 1 to 3 leaves X1 unchanged.
                                X1_Mid = XR_Node(SNode) + Round_50(X_ClearSpan(SNode + 1) / SYS_Bar_Div_Bottom)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid

                            Case 2 'Nối hàn 
                                'Kiểm tra thép phụ có thuộc thép chính?
                                Dim bBar_Main_Is As Boolean
                                ' A welded start first tries to adopt the start end of a main
                                ' bottom bar beginning at the same node. It only falls back to
                                ' support-based development when no such bar exists.
                                bBar_Main_Is = False
                                Dim j, n_j, n_x As Integer
                                n_j = Bar_Main_Bottom_Num
                                For j = 1 To n_j
                                    ' Only the first main bottom bar whose D_SNode equals this
                                    ' bar's start node is used; Exit For stops the search.
                                    If SNode = Bar_Main_Bottom_List(j).D_SNode Then
                                        Dim Shape_Main As Bar_Shape_Info = Bar_Main_Bottom_List(j).F_Shape
                                        ' The main bar's D_Y1 is copied as well, so a matched bar
                                        ' takes the main bar's level and the layer-1 level set
                                        ' just above is replaced.
                                        .I_Shape.B_X1 = Shape_Main.B_X1
                                        .I_Shape.D_Y1 = Shape_Main.D_Y1
                                        .I_Shape.G_Xt1 = Shape_Main.G_Xt1
                                        ' VB evaluates And before Or, so this reads (type 2 with a
                                        ' nonzero left leg I_L1) or type 3. Type 2 with I_L1 = 0
                                        ' means the main bar's bent end is on the right, and the
                                        ' start is then taken as straight.
                                        If Shape_Main.A_Type = 2 And Shape_Main.I_L1 > 0 Or Shape_Main.A_Type = 3 Then
                                            .I_Shape.A_Type = 2
                                            .I_Shape.E_Y2 = Shape_Main.E_Y2
                                            .I_Shape.I_L1 = Shape_Main.I_L1
                                        Else
                                            .I_Shape.A_Type = 1
                                        End If
                                        bBar_Main_Is = True
                                        Exit For
                                    End If
                                Next j
                                ' With no main bar to follow, the start is developed from the
                                ' support. It runs n_x bar diameters to the left of
                                ' XR_Node(SNode), with n_x chosen from the support type.
                                If bBar_Main_Is = False Then
                                    Select Case Support_List(SNode).A_Type '(.A_Type)1: Gối tựa; 2: Gối đàn hồi; 3: Gối khớp; 4: Gối ngàm; 5: Khe co giãn
                                        ' Support types 3, 5 and 6 set nothing here. A_Type, X1
                                        ' and Xt1 keep whatever values the record already had, and
                                        ' any other support type does the same.
                                        Case 3, 5, 6
                                        Case 1, 7
                                            n_x = SYS_Bar_Loc_Bottom + Lo_Add
                                            ' For example, SYS_Bar_Loc_Bottom = 30, Lo_Add = 0 and
                                            ' Fi = 20 give n_x = 30 and X1 = XR_Node(SNode) - 600.
                                            X1_Mid = XR_Node(SNode) - n_x * Fi
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = X1_Mid
                                            .I_Shape.G_Xt1 = X1_Mid
                                        Case 2
                                            n_x = SYS_Bar_Lov_Bottom + Lo_Add
                                            X1_Mid = XR_Node(SNode) - n_x * Fi
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = X1_Mid
                                            .I_Shape.G_Xt1 = X1_Mid

                                        Case 4
                                            n_x = SYS_Bar_Lod_Bottom + Lo_Add
                                            X1_Mid = XR_Node(SNode) - n_x * Fi
                                            .I_Shape.A_Type = 1
                                            .I_Shape.B_X1 = X1_Mid
                                            .I_Shape.G_Xt1 = X1_Mid

                                    End Select
                                End If

                            Case 3 'Noi lên cột
                                ' Start type 3 runs the bar straight to XR_Node(SNode) with no
                                ' development length.
                                X1_Mid = XR_Node(SNode)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid
                        End Select
                        ' X2
                        Select Case .H_EType
                            Case 1
                                ' Mirror of the lap start: the bar stops short of XL_Node(ENode)
                                ' by the same clear-span fraction, taken from span ENode. A_Type
                                ' is not changed on this end.
                                X2_Two = XL_Node(ENode) - Round_50(X_ClearSpan(ENode) / SYS_Bar_Div_Bottom)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two

                            Case 2
                                Dim bBar_Main_Near As Boolean
                                bBar_Main_Near = False
                                ' The extra length is re-evaluated for the end from the end-side
                                ' record of span ENode. This overwrites the start-side value for
                                ' the rest of this bar.
                                If Rebar_List(ENode).C_ENode.B_Bottom.E_k = 0 Then
                                    Lo_Add = 0
                                Else
                                    Lo_Add = SYS_Bar_Lo_Add
                                End If
                                bBar_Main_Near = False
                                Dim j, n_j, n_x As Integer
                                n_j = Bar_Main_Bottom_Num
                                For j = 1 To n_j
                                    ' Only the first main bottom bar ending at the same node is
                                    ' followed. Unlike the start case, its Y level is not copied.
                                    If ENode = Bar_Main_Bottom_List(j).E_ENode Then
                                        Dim Shape_Main As Bar_Shape_Info = Bar_Main_Bottom_List(j).F_Shape
                                        .I_Shape.C_X2 = Shape_Main.C_X2
                                        .I_Shape.H_Xt2 = Shape_Main.H_Xt2
                                        If Shape_Main.A_Type = 2 And Shape_Main.J_L2 > 0 Or Shape_Main.A_Type = 3 Then
                                            ' Adding 1 turns a straight-start bar into type 2 and
                                            ' a bent-start bar into type 3. This matches the
                                            ' A_Type and I_L1 test used at the start end.
                                            .I_Shape.A_Type = .I_Shape.A_Type + 1
                                            .I_Shape.F_Y3 = Shape_Main.F_Y3
                                            .I_Shape.J_L2 = Shape_Main.J_L2
                                        End If
                                        bBar_Main_Near = True
                                        Exit For
                                    End If
                                Next j
                                If bBar_Main_Near = False Then
                                    ' Same support-type fallback as the start, but the development
                                    ' runs n_x diameters to the right of XL_Node(ENode). Types 3,
                                    ' 5 and 6 leave X2 untouched.
                                    Select Case Support_List(ENode).A_Type
                                        Case 3, 5, 6
                                        Case 1, 7
                                            n_x = SYS_Bar_Loc_Bottom + Lo_Add
                                            ' With n_x = 30 and Fi = 20 the bar ends 600 to the
                                            ' right of XL_Node(ENode).
                                            X2_Two = XL_Node(ENode) + n_x * Fi
                                            .I_Shape.C_X2 = X2_Two
                                            .I_Shape.H_Xt2 = X2_Two
                                        Case 2
                                            n_x = SYS_Bar_Lov_Bottom + Lo_Add
                                            X2_Two = XL_Node(ENode) + n_x * Fi
                                            .I_Shape.C_X2 = X2_Two
                                            .I_Shape.H_Xt2 = X2_Two
                                        Case 4
                                            n_x = SYS_Bar_Lod_Bottom + Lo_Add
                                            X2_Two = XL_Node(ENode) + n_x * Fi
                                            .I_Shape.C_X2 = X2_Two
                                            .I_Shape.H_Xt2 = X2_Two
                                    End Select
                                End If
                            Case 3 'nối tới mép cột
                                ' End type 3 stops the bar at XL_Node(ENode) with no development
                                ' length.
                                X2_Two = XL_Node(ENode)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two
                        End Select
                    Case 2 'VI TRI SAU
                        ' Layer 2 sits two SYS_Bar_Ao1 above the soffit. From here the bent-leg
                        ' positions and the depth limits used below are all one cover step further
                        ' inward than layer 1 would need.
                        Y1 = Span_List(SNode + 1).B_Section.D_Dy -
                             Span_List(SNode + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                        .I_Shape.D_Y1 = Y1

                        '****X1
                        '----------Check vi tri add_top********
                        bL1_Add_Top = False
                        Dim Bar_Main_Top_i As Bar_Main_Info
                        Dim n_top As Integer = Bar_Main_Top_Num
                        ' Finds the first main top bar starting at the same node. Its left leg
                        ' I_L1 is the top leg the bottom bar's upward leg must clear.
                        For k = 1 To n_top
                            Bar_Main_Top_i = Bar_Main_Top_List(k)
                            If .E_SNode = Bar_Main_Top_i.D_SNode Then
                                L1_Add_Top = Bar_Main_Top_List(k).F_Shape.I_L1
                                bL1_Add_Top = True
                                Exit For
                            End If
                        Next k

                        bL2_Add_Top = False
                        bL3_Add_Top = False
                        ' Every additional top bar with a welded start (F_SType 2) at the same
                        ' node is checked without stopping. If several match the same layer, the
                        ' last one's I_L1 is kept.
                        For k = 1 To Bar_Add_Top_Num Step 1
                            With Bar_Add_Top_List(k)
                                If _Bar_Add_Bottom.E_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 2 Then
                                    L2_Add_Top = Bar_Add_Top_List(k).I_Shape.I_L1
                                    bL2_Add_Top = True
                                End If
                                If _Bar_Add_Bottom.E_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 3 Then
                                    L3_Add_Top = Bar_Add_Top_List(k).I_Shape.I_L1
                                    bL3_Add_Top = True
                                End If
                            End With
                        Next k
                        Select Case .F_SType '(.F_SType As Integer)1: Nối chồng; 2: Nối hàn; 
                            Case 1 'Nối chồng
                                ' Lap and column-face starts are handled as in layer 1. Unlike
                                ' layer 1, a welded start here never looks at main bottom bars.
                                X1_Mid = XR_Node(SNode) + Round_50(X_ClearSpan(SNode + 1) / SYS_Bar_Div_Bottom)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid

                            Case 3 'Noi lên cột
                                X1_Mid = XR_Node(SNode)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid

                            Case 2 'Nối hàn 
                                Dim x_sp As Decimal
                                ' SYS_Bar_Lov_Bottom is the number of diameters used when the
                                ' support type matches none of the listed cases.
                                Dim an_lm As Integer = SYS_Bar_Lov_Bottom
                                ' x_sp is the support width B_Section.A_B and an_lm the
                                ' development length in bar diameters. This mapping groups types 2
                                ' and 3 together, unlike the layer-1 fallback.
                                Select Case Support_List(SNode).A_Type '(.A_Type)1: Gối tựa; 2: Gối đàn hồi; 3: Gối khớp; 4: Gối ngàm; 5: Khe co giãn
                                    Case 1, 7
                                        an_lm = SYS_Bar_Loc_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    Case 2, 3
                                        an_lm = SYS_Bar_Lov_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    Case 4
                                        an_lm = SYS_Bar_Lod_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    ' Types 5 and 6 assign neither value, so an_lm keeps its
                                    ' default and x_sp is not set on this path.
                                    Case 5, 6
                                End Select

                                'xu ly neo
                                If Check_Can_Extend_Bottom_LeftNode(SNode) = False Then
                                    ' With SYS_CACH_TINH_NEO = 2 the width test is skipped. The
                                    ' bar is always straight and stops four covers inside
                                    ' XL_Node(SNode).
                                    If SYS_CACH_TINH_NEO = 2 Then
                                        .I_Shape.A_Type = 1
                                        .I_Shape.B_X1 = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                        ' The drawn end B_X1 is offset with SYS_Bar_Ao1 while the
                                        ' text/tag point G_Xt1 uses SYS_Bar_Ao. The same split
                                        ' between the two constants runs through all the bent
                                        ' cases below.
                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao

                                    Else
                                        Select Case Support_List(SNode).A_Type
                                            Case 1, 2, 7
                                                ' The straight test needs the full development
                                                ' length plus three covers within the support. For
                                                ' example, an_lm = 30, Fi = 20 and SYS_Bar_Ao1 = 25
                                                ' need x_sp >= 675, so a 700-wide support gives a
                                                ' straight bar starting 600 left of XR_Node(SNode).
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.G_Xt1 = X1_Mid
                                                Else
                                                    ' The development length the support width cannot
                                                    ' hold is turned into an upward leg. With an_lm * Fi
                                                    ' = 600, x_sp = 400 and SYS_Bar_Ao1 = 25 the
                                                    ' unrounded value is 225.
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    ' Tier 1: the leg is accepted if there is no main
                                                    ' top bar here or if both legs fit within the depth
                                                    ' less four covers. With B_H = 500 and SYS_Bar_Ao1 =
                                                    ' 25 the limit is 400; Y3 = 250 with a top leg of
                                                    ' 200 gives 450, so tier 2 is tried.
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                        ' Each tier moves the leg one cover further from
                                                        ' XL_Node(SNode), two covers in tier 1. The stored
                                                        ' leg length I_L1 is computed with SYS_Bar_Ao
                                                        ' instead of SYS_Bar_Ao1.
                                                        X1_Mid = XL_Node(SNode) + 2 * SYS_Bar_Ao1 '-----Line (7)-----
                                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 2 * SYS_Bar_Ao
                                                        .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        ' Tier 2 adds one more cover to the leg height and
                                                        ' moves the leg to three covers. It is checked
                                                        ' against the layer-2 additional top bar and the
                                                        ' depth less five covers.
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            X1_Mid = XL_Node(SNode) + 3 * SYS_Bar_Ao1
                                                            .I_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                                            .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            ' Tier 3 uses four covers for the position and
                                                            ' checks against the layer-3 additional top bar with
                                                            ' the depth less six covers.
                                                            If (bL3_Add_Top = False) Or (Y3 + L3_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1) Then
                                                                X1_Mid = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         3 * SYS_Bar_Ao)
                                                            Else
                                                                ' Tier 4 is taken without any fit test. The leg goes
                                                                ' five covers in from XL_Node(SNode) and its height
                                                                ' includes four covers.
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                X1_Mid = XL_Node(SNode) + 5 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 5 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' Every bent path ends here. The leg top Y2 is the
                                                    ' layer level plus the leg height, and B_X1 takes
                                                    ' the leg position chosen by the tier.
                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.E_Y2 = Y1 + Y3

                                                End If
                                            ' Support types 3 and 4 use the same straight test and
                                            ' tiers as 1, 2 and 7. The only difference is the cap
                                            ' on the leg height applied after the tiers.
                                            Case 3, 4
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.G_Xt1 = X1_Mid
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                        X1_Mid = XL_Node(SNode) + 2 * SYS_Bar_Ao1 '-----Line (7)-----
                                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 2 * SYS_Bar_Ao
                                                        .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(
                                                            an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            X1_Mid = XL_Node(SNode) + 3 * SYS_Bar_Ao1
                                                            .I_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                                            .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(
                                                                an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                                X1_Mid = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp +
                                                                              4 * SYS_Bar_Ao1)
                                                                X1_Mid = XL_Node(SNode) + 5 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 5 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' The leg height is capped at the depth less five
                                                    ' covers, whichever tier was used. For example, B_H
                                                    ' = 500 and SYS_Bar_Ao1 = 25 cap Y3 at 375; I_L1 is
                                                    ' reset to the same limit computed with SYS_Bar_Ao.
                                                    If Y3 > Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        Y3 = Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                        .I_Shape.I_L1 = Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao
                                                    End If

                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.E_Y2 = Y1 + Y3

                                                End If
                                        End Select
                                    End If
                                Else ' Neo đến mép cột  
                                    ' When the node allows extension, the bar runs straight the
                                    ' full an_lm diameters left of XR_Node(SNode), whatever the
                                    ' support width.
                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                    .I_Shape.A_Type = 1
                                    .I_Shape.B_X1 = X1_Mid
                                    .I_Shape.G_Xt1 = X1_Mid

                                End If
                        End Select

                        '****X2
                        '----------Check vi tri add_top********
                        bL1_Add_Top = False
                        ' All three flags and leg lengths are cleared before the end-side search.
                        ' Values found at the start support therefore cannot leak into the checks
                        ' at the end support.
                        bL2_Add_Top = False
                        bL3_Add_Top = False
                        L1_Add_Top = Nothing
                        L2_Add_Top = Nothing
                        L3_Add_Top = Nothing
                        Dim Bar_Main_Top_j As Bar_Main_Info
                        Dim n_Top_L As Integer = Bar_Main_Top_Num

                        ' At the end support the clash is with the right leg J_L2 of the first
                        ' main top bar ending at the same node.
                        For k = 1 To n_Top_L
                            Bar_Main_Top_j = Bar_Main_Top_List(k)
                            If .G_ENode = Bar_Main_Top_j.E_ENode Then
                                L1_Add_Top = Bar_Main_Top_j.F_Shape.J_L2
                                bL1_Add_Top = True
                                Exit For
                            End If
                        Next k
                        '----thep add_top tai goi ben phai
                        Dim Bar_Add_Top_i As Bar_Add_Info
                        ' Additional top bars are matched on a welded end (H_EType 2) at the same
                        ' end node, taking their right leg J_L2. The last match for each layer
                        ' wins.
                        For k = 1 To Bar_Add_Top_Num Step 1
                            Bar_Add_Top_i = Bar_Add_Top_List(k)
                            With Bar_Add_Top_i
                                If _Bar_Add_Bottom.G_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 2 Then
                                    L2_Add_Top = Bar_Add_Top_i.I_Shape.J_L2
                                    bL2_Add_Top = True
                                End If
                                If _Bar_Add_Bottom.G_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 3 Then
                                    L3_Add_Top = Bar_Add_Top_i.I_Shape.J_L2
                                    bL3_Add_Top = True
                                End If
                            End With

                        Next k

                        ' End types 1 and 3 are handled as in layer 1 and leave A_Type unchanged.
                        Select Case .H_EType '(.H_EType As Integer)1: Nối chồng; 2: Nối hàn
                            Case 1 'Nối chồng
                                X2_Two = XL_Node(ENode) - Round_50(X_ClearSpan(ENode) / SYS_Bar_Div_Bottom)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two

                            Case 3 'Nối lên mép cột
                                X2_Two = XL_Node(ENode)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two

                            Case 2 'Nối hàn 
                                ' Both values start at zero here. For support types 5 and 6 the
                                ' extendable case therefore puts X2 exactly at XL_Node(ENode).
                                Dim an_lm As Decimal = 0
                                Dim x_sp As Decimal = 0
                                Select Case Support_List(ENode).A_Type '(.A_Type)1: Gối tựa; 2: Gối đàn hồi; 3: Gối khớp; 4: Gối ngàm; 5: Khe co giãn
                                    Case 1, 7
                                        an_lm = SYS_Bar_Loc_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 2, 3
                                        an_lm = SYS_Bar_Lov_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 4
                                        an_lm = SYS_Bar_Lod_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 5, 6
                                End Select

                                'xu ly neo
                                If Check_Can_Extend_Bottom_RightNode(ENode) = False Then
                                    If SYS_CACH_TINH_NEO = 2 Then
                                        ' This path leaves A_Type unchanged, so the end counts as
                                        ' straight.
                                        .I_Shape.C_X2 = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                    Else
                                        Select Case Support_List(ENode).A_Type
                                            Case 1, 2, 7
                                                ' The same width test as the start. A straight end
                                                ' runs an_lm * Fi to the right of XL_Node(ENode).
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.H_Xt2 = X2_Two
                                                Else
                                                    ' The tiers mirror the start: the leg position is 2,
                                                    ' 3, 4 and then 5 covers left of XR_Node(ENode), and
                                                    ' depth limits use span ENode's B_H.
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                        X2_Two = XR_Node(ENode) - 2 * SYS_Bar_Ao1
                                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 2 * SYS_Bar_Ao
                                                        .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            X2_Two = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                                            .I_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                                            .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <=
                                                               Span_List(ENode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                                X2_Two = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(
                                                                    an_lm * Fi - x_sp + 3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                X2_Two = XR_Node(ENode) - 5 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 5 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(
                                                                    an_lm * Fi - x_sp + 4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' A bent end adds 1 to A_Type, and its leg top F_Y3
                                                    ' is measured from the same layer level Y1.
                                                    .I_Shape.A_Type = .I_Shape.A_Type + 1
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.F_Y3 = Y1 + Y3
                                                End If
                                            ' Same as the branch for types 1, 2 and 7, plus the
                                            ' leg-height cap below.
                                            Case 3, 4
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.H_Xt2 = X2_Two
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(ENode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                        X2_Two = XR_Node(ENode) - 2 * SYS_Bar_Ao1
                                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 2 * SYS_Bar_Ao
                                                        .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            X2_Two = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                                            .I_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                                            .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <=
                                                               Span_List(ENode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                                X2_Two = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                X2_Two = XR_Node(ENode) - 5 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 5 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao)

                                                            End If
                                                        End If
                                                    End If

                                                    ' The same five-cover cap as the start, applied to
                                                    ' span ENode. J_L2 is reset to the depth less five
                                                    ' SYS_Bar_Ao.
                                                    If Y3 > Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        Y3 = Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                        .I_Shape.J_L2 = Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao
                                                    End If

                                                    .I_Shape.A_Type = .I_Shape.A_Type + 1
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.F_Y3 = Y1 + Y3


                                                End If
                                        End Select
                                    End If
                                Else ' neo den mep cot
                                    ' An extendable end is straight and runs an_lm * Fi past
                                    ' XL_Node(ENode).
                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                    .I_Shape.C_X2 = X2_Two
                                    .I_Shape.H_Xt2 = X2_Two

                                End If

                        End Select
                    ' Layer 3 sits three covers above the soffit. Every leg position and depth
                    ' limit below is one cover further inward than in layer 2.
                    Case 3
                        Y1 = Span_List(SNode + 1).B_Section.D_Dy - Span_List(SNode + 1).B_Section.B_H +
                             3 * SYS_Bar_Ao1
                        .I_Shape.D_Y1 = Y1
                        '****X1
                        '----------Check vi tri add_top********
                        bL1_Add_Top = False
                        Dim Bar_Main_top As Bar_Main_Info
                        Dim n_bar_top As Integer = Bar_Main_Top_Num
                        ' Same start-side top-bar search as layer 2: the first main top bar
                        ' sharing the start node supplies L1.
                        For k = 1 To n_bar_top
                            Bar_Main_top = Bar_Main_Top_List(k)
                            If .E_SNode = Bar_Main_top.D_SNode Then
                                L1_Add_Top = Bar_Main_top.F_Shape.I_L1
                                bL1_Add_Top = True
                                Exit For
                            End If
                        Next k

                        bL2_Add_Top = False
                        bL3_Add_Top = False
                        Dim n_add_top As Integer = Bar_Add_Top_Num
                        ' Layer-2 and layer-3 additional top bars with a welded start at this node
                        ' supply L2 and L3, with the last match winning.
                        For k = 1 To n_add_top Step 1
                            Dim Bar_Add_Top_i As Bar_Add_Info
                            Bar_Add_Top_i = Bar_Add_Top_List(k)
                            With Bar_Add_Top_i
                                If _Bar_Add_Bottom.E_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 2 Then
                                    L2_Add_Top = Bar_Add_Top_i.I_Shape.I_L1
                                    bL2_Add_Top = True
                                End If
                                If _Bar_Add_Bottom.E_SNode = .E_SNode And .F_SType = 2 And .D_Loc = 3 Then
                                    L3_Add_Top = Bar_Add_Top_i.I_Shape.I_L1
                                    bL3_Add_Top = True
                                End If
                            End With
                        Next k
                        Select Case .F_SType
                            Case 1 'Nối chồng
                                ' Lap and column-face starts match layers 1 and 2; only the welded
                                ' start depends on the layer.
                                X1_Mid = XR_Node(SNode) + Round_50(X_ClearSpan(SNode + 1) / SYS_Bar_Div_Bottom)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid
                            Case 3 'Noi lên cột
                                X1_Mid = XR_Node(SNode)
                                .I_Shape.A_Type = 1
                                .I_Shape.B_X1 = X1_Mid
                                .I_Shape.G_Xt1 = X1_Mid
                            Case 2 'Nối hàn 
                                Dim x_sp As Decimal
                                ' The default, the support mapping and the unset x_sp for types 5
                                ' and 6 are the same as in layer 2.
                                Dim an_lm As Integer = SYS_Bar_Lov_Bottom
                                Select Case Support_List(SNode).A_Type '(.A_Type)1: Gối tựa; 2: Gối đàn hồi; 3: Gối khớp; 4: Gối ngàm; 5: Khe co giãn
                                    Case 1, 7
                                        an_lm = SYS_Bar_Loc_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    Case 2, 3
                                        an_lm = SYS_Bar_Lov_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    Case 4
                                        an_lm = SYS_Bar_Lod_Bottom
                                        x_sp = Support_List(SNode).B_Section.A_B
                                    Case 5, 6
                                End Select
                                'xu ly neo
                                If Check_Can_Extend_Bottom_LeftNode(SNode) = False Then
                                    If SYS_CACH_TINH_NEO = 2 Then
                                        .I_Shape.A_Type = 1
                                        ' With SYS_CACH_TINH_NEO = 2 this layer keeps the same
                                        ' four-cover stop as layer 2.
                                        .I_Shape.B_X1 = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao

                                    Else
                                        Select Case Support_List(SNode).A_Type
                                            Case 1, 2, 7
                                                ' The straight test is the same as in layer 2 and
                                                ' does not depend on the layer.
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.G_Xt1 = X1_Mid
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    ' Tier 1 in layer 3 allows the depth less five
                                                    ' covers. For example, B_H = 600 and SYS_Bar_Ao1 =
                                                    ' 25 give 475 for Y3 plus the main top bar's L1.
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        ' Legs in layer 3 start three covers from
                                                        ' XL_Node(SNode) and step out to six.
                                                        X1_Mid = XL_Node(SNode) + 3 * SYS_Bar_Ao1 '----(Line 2 - 7)----
                                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                                        .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp +
                                                                      2 * SYS_Bar_Ao1)
                                                        ' Tier 2 checks against the layer-2 additional top
                                                        ' bar with the depth less six covers.
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            X1_Mid = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                                            .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                                            .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(
                                                                an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            ' Tier 3 allows the depth less seven covers.
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                                X1_Mid = XL_Node(SNode) + 5 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 5 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         3 * SYS_Bar_Ao)
                                                            Else
                                                                ' The last tier is taken without a fit test, at six
                                                                ' covers from XL_Node(SNode).
                                                                Y3 = Round_50(an_lm * Fi - x_sp +
                                                                              4 * SYS_Bar_Ao1)
                                                                X1_Mid = XL_Node(SNode) + 6 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 6 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' As in layer 2, the start becomes bent, with leg
                                                    ' top Y1 + Y3 and B_X1 at the chosen tier position.
                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.E_Y2 = Y1 + Y3
                                                End If

                                            ' Types 3 and 4 add the leg-height cap after the
                                            ' tiers.
                                            Case 3, 4
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                                    .I_Shape.A_Type = 1
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.G_Xt1 = X1_Mid
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        X1_Mid = XL_Node(SNode) + 3 * SYS_Bar_Ao1 '----(Line 2 - 7)----
                                                        .I_Shape.G_Xt1 = XL_Node(SNode) + 3 * SYS_Bar_Ao
                                                        .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            X1_Mid = XL_Node(SNode) + 4 * SYS_Bar_Ao1
                                                            .I_Shape.G_Xt1 = XL_Node(SNode) + 4 * SYS_Bar_Ao
                                                            .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <= Span_List(SNode + 1).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                                X1_Mid = XL_Node(SNode) + 5 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 5 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                X1_Mid = XL_Node(SNode) + 6 * SYS_Bar_Ao1
                                                                .I_Shape.G_Xt1 = XL_Node(SNode) + 6 * SYS_Bar_Ao
                                                                .I_Shape.I_L1 = Round_50(an_lm * Fi - x_sp +
                                                                                         4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' The cap stays at five covers even though the
                                                    ' layer-3 tiers allow up to seven. A tier accepted
                                                    ' on a looser limit can still be cut back here.
                                                    If Y3 > Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        Y3 = Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                        .I_Shape.I_L1 = Span_List(SNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao
                                                    End If

                                                    .I_Shape.A_Type = 2
                                                    .I_Shape.B_X1 = X1_Mid
                                                    .I_Shape.E_Y2 = Y1 + Y3
                                                End If
                                        End Select
                                    End If
                                Else ' neo đến mép cột  
                                    ' An extendable node gives a straight start an_lm * Fi left of
                                    ' XR_Node(SNode).
                                    X1_Mid = XR_Node(SNode) - an_lm * Fi
                                    .I_Shape.A_Type = 1
                                    .I_Shape.B_X1 = X1_Mid
                                    .I_Shape.G_Xt1 = X1_Mid
                                End If
                        End Select
                        '****X2
                        '----------Check vi tri add_top********
                        bL1_Add_Top = False
                        ' The start-side values are cleared before the end-side search, as in
                        ' layer 2.
                        bL2_Add_Top = False
                        bL3_Add_Top = False
                        L1_Add_Top = Nothing
                        L2_Add_Top = Nothing
                        L3_Add_Top = Nothing
                        Dim n_bar_top_R As Integer = Bar_Main_Top_Num
                        ' The first main top bar ending at the same node supplies its right leg
                        ' J_L2 as L1.
                        For k = 1 To n_bar_top_R
                            Bar_Main_top = Bar_Main_Top_List(k)
                            If .G_ENode = Bar_Main_top.E_ENode Then
                                L1_Add_Top = Bar_Main_top.F_Shape.J_L2
                                bL1_Add_Top = True
                                Exit For
                            End If
                        Next k
                        '----thep add_top tai goi ben phai
                        Dim n_add_top_R As Integer = Bar_Add_Top_Num
                        ' Layer-2 and layer-3 additional top bars with a welded end at this node
                        ' supply J_L2 as L2 and L3.
                        For k = 1 To n_add_top_R Step 1
                            Dim Bar_Add_Top_i As Bar_Add_Info
                            Bar_Add_Top_i = Bar_Add_Top_List(k)
                            With Bar_Add_Top_i
                                If _Bar_Add_Bottom.G_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 2 Then
                                    L2_Add_Top = Bar_Add_Top_i.I_Shape.J_L2
                                    bL2_Add_Top = True
                                End If
                                If _Bar_Add_Bottom.G_ENode = .G_ENode And .H_EType = 2 And .D_Loc = 3 Then
                                    L3_Add_Top = Bar_Add_Top_i.I_Shape.J_L2
                                    bL3_Add_Top = True
                                End If
                            End With
                        Next k
                        ' Lap and column-face ends as before; they do not change A_Type.
                        Select Case .H_EType
                            Case 1
                                X2_Two = XL_Node(ENode) - Round_50(X_ClearSpan(ENode) / SYS_Bar_Div_Bottom)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two
                            Case 3
                                X2_Two = XL_Node(ENode)
                                .I_Shape.C_X2 = X2_Two
                                .I_Shape.H_Xt2 = X2_Two
                            Case 2
                                ' Both values start at zero, so types 5 and 6 with an extendable
                                ' node end the bar at XL_Node(ENode).
                                Dim an_lm As Decimal = 0
                                Dim x_sp As Decimal = 0
                                Select Case Support_List(ENode).A_Type '(.A_Type)1: Gối tựa; 2: Gối đàn hồi; 3: Gối khớp; 4: Gối ngàm; 5: Khe co giãn
                                    Case 1, 7
                                        an_lm = SYS_Bar_Loc_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 2, 3
                                        an_lm = SYS_Bar_Lov_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 4
                                        an_lm = SYS_Bar_Lod_Bottom
                                        x_sp = Support_List(ENode).B_Section.A_B
                                    Case 5, 6
                                End Select

                                'xu ly neo
                                If Check_Can_Extend_Bottom_RightNode(ENode) = False Then
                                    If SYS_CACH_TINH_NEO = 2 Then
                                        ' Straight end four covers inside XR_Node(ENode); A_Type
                                        ' is not incremented.
                                        .I_Shape.C_X2 = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                    Else
                                        Select Case Support_List(ENode).A_Type
                                            Case 1, 2, 7
                                                ' Same width test: three covers of clearance beyond
                                                ' the development length.
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.H_Xt2 = X2_Two
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    ' Layer-3 tiers at the end: positions 3 to 6 covers
                                                    ' left of XR_Node(ENode), with depth limits of 5, 6
                                                    ' and 7 covers.
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        X2_Two = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                                        .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(ENode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            X2_Two = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                                            .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                                            .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <=
                                                               Span_List(ENode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                                X2_Two = XR_Node(ENode) - 5 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 5 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                ' The final tier is taken unchecked at six covers.
                                                                X2_Two = XR_Node(ENode) - 6 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 6 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If
                                                    ' The bent end raises A_Type by one and stores its
                                                    ' leg top as F_Y3.
                                                    .I_Shape.A_Type = .I_Shape.A_Type + 1
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.F_Y3 = Y1 + Y3
                                                End If
                                            ' Types 3 and 4 follow the same tiers, then the
                                            ' five-cover cap.
                                            Case 3, 4
                                                If x_sp >= an_lm * Fi + 3 * SYS_Bar_Ao1 Then
                                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.H_Xt2 = X2_Two
                                                Else
                                                    Y3 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao1)
                                                    If bL1_Add_Top = False Or Y3 + L1_Add_Top <= Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        X2_Two = XR_Node(ENode) - 3 * SYS_Bar_Ao1
                                                        .I_Shape.H_Xt2 = XR_Node(ENode) - 3 * SYS_Bar_Ao
                                                        .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + SYS_Bar_Ao)
                                                    Else
                                                        Y3 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao1)
                                                        If bL2_Add_Top = False Or Y3 + L2_Add_Top <= Span_List(ENode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            X2_Two = XR_Node(ENode) - 4 * SYS_Bar_Ao1
                                                            .I_Shape.H_Xt2 = XR_Node(ENode) - 4 * SYS_Bar_Ao
                                                            .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 2 * SYS_Bar_Ao)
                                                        Else
                                                            Y3 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao1)
                                                            If bL3_Add_Top = False Or Y3 + L3_Add_Top <=
                                                                    Span_List(ENode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                                X2_Two = XR_Node(ENode) - 5 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 5 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 3 * SYS_Bar_Ao)
                                                            Else
                                                                Y3 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao1)
                                                                X2_Two = XR_Node(ENode) - 6 * SYS_Bar_Ao1
                                                                .I_Shape.H_Xt2 = XR_Node(ENode) - 6 * SYS_Bar_Ao
                                                                .I_Shape.J_L2 = Round_50(an_lm * Fi - x_sp + 4 * SYS_Bar_Ao)
                                                            End If
                                                        End If
                                                    End If

                                                    ' Caps the leg at span ENode's depth less five
                                                    ' covers, even though the layer-3 tiers allow up to
                                                    ' seven.
                                                    If Y3 > Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        Y3 = Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                        .I_Shape.J_L2 = Span_List(ENode).B_Section.B_H - 5 * SYS_Bar_Ao
                                                    End If

                                                    .I_Shape.A_Type = .I_Shape.A_Type + 1
                                                    .I_Shape.C_X2 = X2_Two
                                                    .I_Shape.F_Y3 = Y1 + Y3
                                                End If
                                        End Select
                                    End If
                                Else '   neo den mep cot
                                    ' An extendable end is straight, an_lm * Fi right of
                                    ' XL_Node(ENode).
                                    X2_Two = XL_Node(ENode) + an_lm * Fi
                                    .I_Shape.C_X2 = X2_Two
                                    .I_Shape.H_Xt2 = X2_Two

                                End If
                        End Select

                End Select

            End With
            ' Stores the computed shape back into the list slot the bar was read from.
            Bar_Add_Bottom_List(i) = _Bar_Add_Bottom
        Next i

    End Sub
#End Region

End Module
