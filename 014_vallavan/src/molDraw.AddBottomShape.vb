' Fills in the drawn shape (I_Shape) of every bar in Bar_Add_Bottom_List, one record at a time.
' For each bar it works out a start abscissa, an end abscissa and a vertical level. Where a
' straight end cannot be held at a node, it adds a bent leg with a height and a length. D_Loc
' chooses the level, F_SType the start and H_EType the end. Geometry comes from the shared node,
' span and support tables and from the main bottom, main top and top added bar lists, which must
' already hold shapes. The start pass must run before the end pass, because a bent end adds one to
' the shape type that the start pass set.
Partial Module molDraw
    ''' <summary>
    ''' Takes no arguments and returns nothing; all inputs and outputs are module level lists
    ''' indexed from 1. Every loop runs from 1 to the matching count variable, so entries beyond a
    ''' count are never read or changed.
    ''' </summary>
    Public Sub Bar_Add_Bottom_Shaped()
        ' The count is read once before the loop; a count of zero or less skips the loop and
        ' leaves the list as it was.
        Dim grn As Integer = Bar_Add_Bottom_Num
        For i = 1 To grn
            'Gan gia tri cua thanh cau tao
            Dim bar_add As Bar_Add_Info = Bar_Add_Bottom_List(i)
            ' Fi, sNode and eNode are typed Object, so the products with Fi and index arithmetic
            ' such as sNode + 1 are resolved at run time from whatever value types the record
            ' holds.
            Dim Fi As Object = bar_add.B_Fi
            Dim Quantity As Object = bar_add.C_Quantity
            Dim sNode As Object = bar_add.E_SNode
            Dim eNode As Object = bar_add.G_ENode
            ' Extra multiple added to the length factors in D_Loc 1: zero when E_k of the bottom
            ' start data in Rebar_List(sNode + 1) is zero, otherwise SYS_Bar_Lo_Add. The end side
            ' of D_Loc 1 recomputes it from Rebar_List(eNode); D_Loc 2 and 3 never read it.
            Dim Lo_Add_Bottom As Integer
            If Rebar_List(sNode + 1).A_SNode.B_Bottom.E_k = 0 Then
                Lo_Add_Bottom = 0
            Else
                Lo_Add_Bottom = SYS_Bar_Lo_Add
            End If


            ' D_Loc chooses one of three levels and with it the rules for both ends. A value
            ' outside 1 to 3 matches no case, so I_Shape keeps its old content, but the record is
            ' still stored back.
            Select Case bar_add.D_Loc
                Case 1
                    Dim y1 As Decimal
                    ' The level is the section's D_Dy minus its depth B_H, raised by one
                    ' SYS_Bar_Ao1 here and by two and three in the other cases. With D_Dy 0, B_H
                    ' 500 and SYS_Bar_Ao1 25, y1 is -475 here, -450 for D_Loc 2 and -425 for D_Loc
                    ' 3. The section comes from Span_List(sNode + 1), the span the code pairs with
                    ' the start node.
                    y1 = Span_List(sNode + 1).B_Section.D_Dy - Span_List(sNode + 1).B_Section.B_H + SYS_Bar_Ao1
                    bar_add.I_Shape.D_Y1 = y1
                    '___________________________Xac dinh hoanh do xR_________________________
                    Select Case bar_add.F_SType
                        ' Start type 1 stops the bar inside the span. The start is XR_Node(sNode)
                        ' plus the clear span divided by SYS_Bar_Div_Bottom, rounded by Round_50.
                        ' With XR_Node 1000, clear span 6000 and divisor 4, the offset is Round_50
                        ' of 1500. B_X1 and G_Xt1 get the same value, and the shape is straight.
                        Case 1 'shape 1
                            Dim xR As Decimal
                            xR = XR_Node(sNode) + Round_50(X_ClearSpan(sNode + 1) / SYS_Bar_Div_Bottom)
                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                        Case 2 'shape 3
                            Dim findNguoc As Boolean = False
                            ' Start type 2 first looks for a main bottom bar starting at the same
                            ' node. If one exists, its start geometry is copied so both bars
                            ' finish alike. Only the first match in list order is used.
                            For j = 1 To Bar_Main_Bottom_Num
                                'Tim kiem neo cung thang hang
                                If sNode = Bar_Main_Bottom_List(j).D_SNode Then
                                    Dim shape1 As Bar_Shape_Info = Bar_Main_Bottom_List(j).F_Shape
                                    bar_add.I_Shape.B_X1 = shape1.B_X1
                                    bar_add.I_Shape.D_Y1 = shape1.D_Y1
                                    bar_add.I_Shape.G_Xt1 = shape1.G_Xt1
                                    'Neu neo cung thang hang la neo nguoc
                                    If shape1.A_Type = 2 And shape1.I_L1 > 0 Or shape1.A_Type = 3 Then
                                        bar_add.I_Shape.A_Type = 2
                                        bar_add.I_Shape.E_Y2 = shape1.E_Y2
                                        bar_add.I_Shape.I_L1 = shape1.I_L1
                                    Else
                                        bar_add.I_Shape.A_Type = 1
                                    End If
                                    findNguoc = True
                                    'Neu tin thay neo cung thang hang thi dung lai
                                    Exit For
                                End If
                            Next
                            ' With no matching main bar, the start is placed by the support type
                            ' at sNode instead.
                            If Not findNguoc Then
                                ' Support types 3, 5 and 6 set nothing, so B_X1, G_Xt1 and A_Type
                                ' keep whatever the record held before this call.
                                Select Case Support_List(sNode).A_Type
                                    Case 3, 5, 6 'Goi
                                    Case 1, 7 'Tu do, khop doc lap
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Loc_Bottom + Lo_Add_Bottom
                                        ' The bar reaches back from XR_Node(sNode) by (factor +
                                        ' Lo_Add_Bottom) times Fi. With XR_Node 1000, factor 20,
                                        ' Lo_Add_Bottom 0 and Fi 16, xR = 1000 - 320 = 680. Types
                                        ' 2 and 4 below repeat this with SYS_Bar_Lov_Bottom and
                                        ' SYS_Bar_Lod_Bottom as the factor.
                                        Dim xR As Decimal = XR_Node(sNode) - bLoc_bottom * Fi
                                        bar_add.I_Shape.A_Type = 1
                                        bar_add.I_Shape.B_X1 = xR
                                        bar_add.I_Shape.G_Xt1 = xR
                                    Case 2 'tua dau
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Lov_Bottom + Lo_Add_Bottom
                                        Dim xR As Decimal = XR_Node(sNode) - bLoc_bottom * Fi
                                        bar_add.I_Shape.A_Type = 1
                                        bar_add.I_Shape.B_X1 = xR
                                        bar_add.I_Shape.G_Xt1 = xR
                                    Case 4 'tua chan
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Lod_Bottom + Lo_Add_Bottom
                                        Dim xR As Decimal = XR_Node(sNode) - bLoc_bottom * Fi
                                        bar_add.I_Shape.A_Type = 1
                                        bar_add.I_Shape.B_X1 = xR
                                        bar_add.I_Shape.G_Xt1 = xR
                                End Select
                            End If
                        ' Start type 3 places the start exactly at XR_Node(sNode), with no offset
                        ' and no bend.
                        Case 3 'Shape
                            Dim xR As Decimal = XR_Node(sNode)
                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                    End Select
                    '___________________________Xac dinh hoanh do xL_________________________
                    Select Case bar_add.H_EType
                        ' End type 1 mirrors start type 1. The end sits before XL_Node(eNode) by
                        ' Round_50 of X_ClearSpan(eNode) / SYS_Bar_Div_Bottom, using span eNode,
                        ' the span paired with the end node. A_Type is left as the start pass set
                        ' it.
                        Case 1 'shape 1
                            Dim xL As Decimal
                            xL = XL_Node(eNode) - Round_50((X_ClearSpan(eNode) / SYS_Bar_Div_Bottom))
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                        Case 2 'shap 3
                            Dim findNguoc As Boolean = False
                            ' Lo_Add_Bottom is recomputed from the end data of Rebar_List(eNode),
                            ' so the end factor depends on the end node and not the start. This
                            ' happens only for end type 2, the only end branch that uses it.
                            If Rebar_List(eNode).C_ENode.B_Bottom.E_k = 0 Then
                                Lo_Add_Bottom = 0
                            Else
                                Lo_Add_Bottom = SYS_Bar_Lo_Add
                            End If
                            findNguoc = False
                            For j = 1 To Bar_Main_Bottom_Num

                                ' Only the first main bottom bar ending at eNode is used. Its C_X2
                                ' and H_Xt2 are copied so both bars end at the same point.
                                If eNode = Bar_Main_Bottom_List(j).E_ENode Then
                                    Dim shape2 As Bar_Shape_Info = Bar_Main_Bottom_List(j).F_Shape
                                    'gan xL
                                    bar_add.I_Shape.C_X2 = shape2.C_X2
                                    bar_add.I_Shape.H_Xt2 = shape2.H_Xt2
                                    'Neu neo doi dien thang hang la neo nguoc
                                    If shape2.A_Type = 2 And shape2.J_L2 > 0 Or shape2.A_Type = 3 Then
                                        bar_add.I_Shape.A_Type = bar_add.I_Shape.A_Type + 1
                                        bar_add.I_Shape.F_Y3 = shape2.F_Y3
                                        bar_add.I_Shape.J_L2 = shape2.J_L2
                                    End If
                                    findNguoc = True
                                    Exit For
                                End If

                            Next
                            'Neu la khong tim thay neo doi dien nguoc
                            If Not findNguoc Then
                                ' Without a matching main bar, the end is placed by the support
                                ' type at eNode, extending forward: xL = XL_Node(eNode) + (factor
                                ' + Lo_Add_Bottom) * Fi. Types 3, 5 and 6 leave C_X2 and H_Xt2
                                ' unchanged, and no case here changes A_Type.
                                Select Case Support_List(eNode).A_Type
                                    Case 3, 5, 6
                                        'Goi
                                    Case 1, 7
                                        'Tu do, khop doc lap
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Loc_Bottom + Lo_Add_Bottom
                                        Dim xL As Decimal = XL_Node(eNode) + bLoc_bottom * Fi
                                        bar_add.I_Shape.C_X2 = xL
                                        bar_add.I_Shape.H_Xt2 = xL
                                        'Tua dau
                                    Case 2
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Lov_Bottom + Lo_Add_Bottom
                                        Dim xL As Decimal = XL_Node(eNode) + bLoc_bottom * Fi
                                        bar_add.I_Shape.C_X2 = xL
                                        bar_add.I_Shape.H_Xt2 = xL
                                    Case 4
                                        'Tua chan
                                        Dim bLoc_bottom As Integer
                                        bLoc_bottom = SYS_Bar_Lod_Bottom + Lo_Add_Bottom
                                        Dim xL As Decimal = XL_Node(eNode) + bLoc_bottom * Fi
                                        bar_add.I_Shape.C_X2 = xL
                                        bar_add.I_Shape.H_Xt2 = xL
                                End Select
                            End If

                        Case 3 'shap
                            ' End type 3 places the end exactly at XL_Node(eNode).
                            Dim xL As Decimal = XL_Node(eNode)
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                    End Select

                Case 2 'Cau tao tren
                    Dim y1 As Decimal
                    ' D_Loc 2 sits one SYS_Bar_Ao1 above D_Loc 1. A bent end here rises from y1
                    ' and must fit in the section depth beside the bent legs of top bars at the
                    ' same node, so the leg lengths of those bars are gathered first.
                    y1 = Span_List(sNode + 1).B_Section.D_Dy - Span_List(sNode + 1).B_Section.B_H + 2 * SYS_Bar_Ao1
                    bar_add.I_Shape.D_Y1 = y1
                    ' findsNode with L1_main describes the first main top bar starting at this
                    ' node. total_atop_sNode with L2_ATop, and total_atop_sNode1 with L3_ATop1,
                    ' describe added top bars at this node with start type 2 at D_Loc 2 and 3.
                    ' Each flag lets a depth check below pass outright when no such bar exists.
                    Dim findsNode As Boolean = False
                    Dim L1_main As Decimal ' chieu dai neo nguoc thanh chinh tren dau neo phai
                    Dim L2_ATop, L3_ATop1, L4_ATop2 As Decimal ' chieu dai neo nguoc cau tao tren dau neo trai
                    Dim total_atop_sNode As Boolean = False
                    Dim total_atop_sNode1 As Boolean = False
                    'Xu tai dau neo temp
                    For k = 1 To Bar_Main_Top_Num
                        ' This loop stops at the first match, so only one main top bar's I_L1 is
                        ' counted.
                        Dim bar_main As Bar_Main_Info = Bar_Main_Top_List(k)
                        'Neu tim thay thanh chinh cung thang hang tren cac goi tuong ung
                        If bar_add.E_SNode = bar_main.D_SNode Then

                            L1_main = bar_main.F_Shape.I_L1
                            findsNode = True
                            Exit For
                        End If
                    Next
                    For k = 1 To Bar_Add_Top_Num
                        Dim bar_atop As Bar_Add_Info = Bar_Add_Top_List(k)
                        ' This loop has no Exit For. When several added top bars match the same
                        ' D_Loc, the last one in list order supplies the length.
                        If bar_add.E_SNode = bar_atop.E_SNode And bar_atop.F_SType = 2 And bar_atop.D_Loc = 2 Then
                            L2_ATop = bar_atop.I_Shape.I_L1
                            total_atop_sNode = True
                        End If
                        If bar_add.E_SNode = bar_atop.E_SNode And bar_atop.F_SType = 2 And bar_atop.D_Loc = 3 Then
                            L3_ATop1 = bar_atop.I_Shape.I_L1
                            total_atop_sNode1 = True
                        End If
                    Next
                    '___________________________Xac dinh hoanh do xR_________________________
                    Select Case bar_add.F_SType
                        ' Start types 1 and 3 use the same formulas as in D_Loc 1 and ignore the
                        ' top bar lengths gathered above.
                        Case 1 'shape 1
                            Dim xR As Decimal
                            xR = XR_Node(sNode) + Round_50(X_ClearSpan(sNode + 1) / SYS_Bar_Div_Bottom)
                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                        Case 3 'Shape
                            Dim xR As Decimal = XR_Node(sNode)
                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                        Case 2
                            ' LocBottom starts at SYS_Bar_Lov_Bottom and is replaced by the factor
                            ' for the start support type. L4_ATop2 takes the support section width
                            ' A_B, the room available for a straight end. Types 5 and 6 assign
                            ' neither, so LocBottom keeps SYS_Bar_Lov_Bottom.
                            Dim LocBottom As Integer = SYS_Bar_Lov_Bottom  'Gia tri tam, lay gia tri tua dau

                            Select Case Support_List(sNode).A_Type
                                Case 1, 7
                                    LocBottom = SYS_Bar_Loc_Bottom  'Lay gia tri tu do va khop doc lap
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B
                                Case 2, 3
                                    LocBottom = SYS_Bar_Lov_Bottom 'Lay gia tri tua dau va tua tu
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B
                                Case 4
                                    LocBottom = SYS_Bar_Lod_Bottom 'Lay gia tri tua chan
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B

                                Case 5 'Lap trong truong hop goi thi ko can lam gi ca

                                Case 6 'Lap trong truong hop goi thi ko can lam gi ca

                            End Select
                            ' When Check_Can_Extend_Bottom_LeftNode(sNode) returns True, the Else
                            ' branch reaches back LocBottom * Fi from XR_Node(sNode) without a
                            ' bend. Otherwise the start must be finished inside the support,
                            ' either by a fixed inset or by a bend.
                            If Not Check_Can_Extend_Bottom_LeftNode(sNode) Then
                                If SYS_CACH_TINH_NEO = 2 Then
                                    bar_add.I_Shape.A_Type = 1
                                    ' With SYS_CACH_TINH_NEO equal to 2, the start is straight,
                                    ' four SYS_Bar_Ao1 past XL_Node(sNode) for B_X1 and four
                                    ' SYS_Bar_Ao for G_Xt1, whatever the support type or top bars.
                                    ' Every bent branch below keeps this split of SYS_Bar_Ao1 for
                                    ' the bend point and SYS_Bar_Ao for G_Xt1.
                                    bar_add.I_Shape.B_X1 = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao

                                Else
                                    ' Support types 5 and 6 have no case here, so for any other
                                    ' SYS_CACH_TINH_NEO value their start is not set by this pass.
                                    Select Case Support_List(sNode).A_Type
                                        Case 1, 2, 7   'Neu la tu do, tua dau,tua tu
                                            Dim xR As Decimal
                                            ' The start stays straight if the support width covers
                                            ' LocBottom * Fi plus three SYS_Bar_Ao1. With
                                            ' LocBottom 30, Fi 20 and Ao1 25, the width must be at
                                            ' least 675. Otherwise the shortfall becomes a
                                            ' vertical leg.
                                            If L4_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xR = XR_Node(sNode) - LocBottom * Fi
                                                bar_add.I_Shape.A_Type = 1
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.G_Xt1 = xR
                                            Else
                                                ' temp is the leg height: the shortfall LocBottom *
                                                ' Fi - L4_ATop2 plus one SYS_Bar_Ao1, rounded by
                                                ' Round_50. With the numbers above and a support 300
                                                ' wide, this is Round_50 of 325.
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao1)
                                                ' The bend is tried at points two, three, four and
                                                ' five SYS_Bar_Ao1 past XL_Node(sNode), and each
                                                ' step adds one SYS_Bar_Ao1 to the leg. A point is
                                                ' taken when no competing top bar exists at that
                                                ' level, or when both legs fit in B_H less four,
                                                ' five or six SYS_Bar_Ao1. With B_H 500 and Ao1 25,
                                                ' the first point needs temp + L1_main of at most
                                                ' 400.
                                                If Not findsNode Or temp + L1_main <= Span_List(sNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                    xR = XL_Node(sNode) + 2 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 2 * SYS_Bar_Ao
                                                    ' I_L1 is the drawn leg length, computed like temp
                                                    ' but with SYS_Bar_Ao in place of SYS_Bar_Ao1. It
                                                    ' can therefore differ from the height used for
                                                    ' E_Y2.
                                                    bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        xR = XL_Node(sNode) + 3 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 3 * SYS_Bar_Ao
                                                        bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(sNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            xR = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            ' The last point is taken without any depth check,
                                                            ' so the cascade always yields a position.
                                                            temp = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xR = XL_Node(sNode) + 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' A bent start is type 2. B_X1 is the chosen bend
                                                ' point, E_Y2 the top of the leg at y1 plus temp,
                                                ' and G_Xt1 was set in the chosen step.
                                                bar_add.I_Shape.A_Type = 2
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.E_Y2 = y1 + temp
                                            End If

                                        ' Types 3 and 4 follow the same steps as types 1, 2 and 7
                                        ' and then cap the leg.
                                        Case 3, 4 'tua chan ,goi, khop neo ,khop lap
                                            Dim xR As Decimal
                                            If L4_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xR = XR_Node(sNode) - LocBottom * Fi
                                                bar_add.I_Shape.A_Type = 1
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.G_Xt1 = xR
                                            Else
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(sNode + 1).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                    xR = XL_Node(sNode) + 2 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 2 * SYS_Bar_Ao
                                                    bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        xR = XL_Node(sNode) + 3 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 3 * SYS_Bar_Ao
                                                        bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(sNode + 1).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                            xR = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xR = XL_Node(sNode) + 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' The leg height is capped at B_H less five
                                                ' SYS_Bar_Ao1 and the drawn length at B_H less five
                                                ' SYS_Bar_Ao. This happens after the point was
                                                ' chosen, so xR keeps the point picked for the
                                                ' uncapped leg. With B_H 500 and Ao1 25, the height
                                                ' cannot exceed 375.
                                                If temp > Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    temp = Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.I_L1 = Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao
                                                End If

                                                bar_add.I_Shape.A_Type = 2
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.E_Y2 = y1 + temp
                                            End If
                                    End Select
                                End If
                            Else
                                ' For an extendable start, the bar is straight and reaches back
                                ' LocBottom * Fi from XR_Node(sNode). For support types 5 and 6,
                                ' LocBottom is still SYS_Bar_Lov_Bottom.
                                Dim xR As Decimal = XR_Node(sNode) - LocBottom * Fi
                                bar_add.I_Shape.A_Type = 1
                                bar_add.I_Shape.B_X1 = xR
                                bar_add.I_Shape.G_Xt1 = xR
                            End If
                    End Select
                    '_____________________________Xac dinh hoanh do xL________________________________

                    findsNode = False
                    ' The flags and lengths are cleared before the end pass because the end loops
                    ' assign them only on a match. Without this, values from the start node would
                    ' enter the end node's depth checks. Assigning Nothing to a Decimal gives
                    ' zero.
                    total_atop_sNode = False
                    total_atop_sNode1 = False
                    L1_main = Nothing
                    L2_ATop = Nothing
                    L3_ATop1 = Nothing


                    ' The same gathering as for the start, now for bars ending at eNode: it
                    ' matches E_ENode, G_ENode and H_EType, and reads J_L2 instead of I_L1.
                    For k = 1 To Bar_Main_Top_Num
                        Dim bar_main As Bar_Main_Info = Bar_Main_Top_List(k)
                        'Neu tim thay thanh chinh cung thang hang tren cac goi tuong ung
                        If bar_add.G_ENode = bar_main.E_ENode Then

                            L1_main = bar_main.F_Shape.J_L2
                            findsNode = True
                            Exit For
                        End If
                    Next
                    For k = 1 To Bar_Add_Top_Num
                        Dim bar_atop As Bar_Add_Info = Bar_Add_Top_List(k)
                        If bar_add.G_ENode = bar_atop.G_ENode And bar_atop.H_EType = 2 And bar_atop.D_Loc = 2 Then
                            L2_ATop = bar_atop.I_Shape.J_L2
                            total_atop_sNode = True
                        End If
                        If bar_add.G_ENode = bar_atop.G_ENode And bar_atop.H_EType = 2 And bar_atop.D_Loc = 3 Then
                            L3_ATop1 = bar_atop.I_Shape.J_L2
                            total_atop_sNode1 = True
                        End If
                    Next
                    Select Case bar_add.H_EType
                        ' End types 1 and 3 reuse the D_Loc 1 formulas and ignore the gathered
                        ' lengths.
                        Case 1 'shape 1
                            Dim xL As Decimal
                            xL = XL_Node(eNode) - Round_50((X_ClearSpan(eNode) / SYS_Bar_Div_Bottom))
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                        Case 3 'shap
                            Dim xL As Decimal = XL_Node(eNode)
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                        Case 2
                            ' Unlike the start side, LocBottom here is a Decimal starting at zero.
                            ' For support types 5 and 6, both LocBottom and L6_ATop2 stay zero, so
                            ' an extendable end sits exactly at XL_Node(eNode).
                            Dim LocBottom As Decimal = 0
                            Dim L6_ATop2 As Decimal = 0
                            Select Case Support_List(eNode).A_Type
                                Case 1, 7
                                    LocBottom = SYS_Bar_Loc_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 2, 3
                                    LocBottom = SYS_Bar_Lov_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 4
                                    LocBottom = SYS_Bar_Lod_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 5 'Lap trong truong hop goi thi ko can lam gi ca

                                Case 6 'Lap trong truong hop goi thi ko can lam gi ca
                            End Select
                            If Not Check_Can_Extend_Bottom_RightNode(eNode) Then
                                If SYS_CACH_TINH_NEO = 2 Then
                                    ' With SYS_CACH_TINH_NEO equal to 2, a non-extendable end is
                                    ' inset four SYS_Bar_Ao1 before XR_Node(eNode). A_Type is not
                                    ' touched, so the start pass's value stands.
                                    bar_add.I_Shape.C_X2 = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                Else
                                    Select Case Support_List(eNode).A_Type
                                        Case 1, 2, 7
                                            Dim xL As Decimal
                                            ' The end stays straight, reaching forward LocBottom *
                                            ' Fi from XL_Node(eNode), when the support width
                                            ' exceeds that length by at least three SYS_Bar_Ao1.
                                            If L6_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xL = XL_Node(eNode) + LocBottom * Fi
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.H_Xt2 = xL
                                            Else
                                                ' Mirrors the start: the bend point moves back from
                                                ' XR_Node(eNode) by two, three, four and then five
                                                ' SYS_Bar_Ao1, and the leg grows one SYS_Bar_Ao1 per
                                                ' step. J_L2 holds the leg length computed with
                                                ' SYS_Bar_Ao, and the depth limits read
                                                ' Span_List(eNode).
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                    xL = XR_Node(eNode) - 2 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 2 * SYS_Bar_Ao
                                                    bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        xL = XR_Node(eNode) - 3 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 3 * SYS_Bar_Ao
                                                        bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            xL = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xL = XR_Node(eNode) - 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' A bent end adds one to the start pass's type,
                                                ' giving 2 after a straight start and 3 after a bent
                                                ' start. F_Y3 is the top of the end leg.
                                                bar_add.I_Shape.A_Type = bar_add.I_Shape.A_Type + 1 ' tang them 1 diem uon
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.F_Y3 = y1 + temp
                                            End If

                                        ' Types 3 and 4 repeat the steps and then cap the leg, as
                                        ' on the start side.
                                        Case 3, 4
                                            Dim xL As Decimal
                                            If L6_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xL = XL_Node(eNode) + LocBottom * Fi
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.H_Xt2 = xL
                                            Else
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 4 * SYS_Bar_Ao1 Then
                                                    xL = XR_Node(eNode) - 2 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 2 * SYS_Bar_Ao
                                                    bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                        xL = XR_Node(eNode) - 3 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 3 * SYS_Bar_Ao
                                                        bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                            xL = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xL = XR_Node(eNode) - 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' The cap matches the start side: height at most B_H
                                                ' less five SYS_Bar_Ao1 and J_L2 at most B_H less
                                                ' five SYS_Bar_Ao. It applies after xL was chosen.
                                                If temp > Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    temp = Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.J_L2 = Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao
                                                End If
                                                bar_add.I_Shape.A_Type = bar_add.I_Shape.A_Type + 1 ' tang them 1 diem uon
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.F_Y3 = y1 + temp
                                            End If

                                    End Select
                                End If
                            Else
                                ' For an extendable end, the bar is straight to XL_Node(eNode) +
                                ' LocBottom * Fi.
                                Dim xL As Decimal = XL_Node(eNode) + LocBottom * Fi
                                bar_add.I_Shape.C_X2 = xL
                                bar_add.I_Shape.H_Xt2 = xL
                            End If
                    End Select
                Case 3 ' Cau tao giua bung
                    Dim y1 As Decimal
                    ' D_Loc 3 sits two SYS_Bar_Ao1 above D_Loc 1. Its logic follows D_Loc 2, but
                    ' each bend point and depth limit is shifted by one more SYS_Bar_Ao1.
                    y1 = Span_List(sNode + 1).B_Section.D_Dy - Span_List(sNode + 1).B_Section.B_H + 3 * SYS_Bar_Ao1
                    bar_add.I_Shape.D_Y1 = y1

                    Dim findsNode As Boolean = False
                    Dim L1_main, L2_ATop, L3_ATop1 As Decimal
                    Dim total_atop_sNode, total_atop_sNode1 As Boolean
                    'Xu tai dau neo temp
                    For k = 1 To Bar_Main_Top_Num
                        ' Same gathering as D_Loc 2: the first main top bar starting at sNode, and
                        ' the last added top bars there with start type 2 at D_Loc 2 and 3.
                        Dim bar_main As Bar_Main_Info = Bar_Main_Top_List(k)
                        'Neu tim thay thanh chinh cung thang hang tren cac goi tuong ung
                        If bar_add.E_SNode = bar_main.D_SNode Then

                            L1_main = bar_main.F_Shape.I_L1
                            findsNode = True
                            Exit For
                        End If
                    Next
                    total_atop_sNode = False
                    total_atop_sNode1 = False
                    For k = 1 To Bar_Add_Top_Num
                        Dim bar_atop As Bar_Add_Info = Bar_Add_Top_List(k)
                        If bar_add.E_SNode = bar_atop.E_SNode And bar_atop.F_SType = 2 And bar_atop.D_Loc = 2 Then
                            L2_ATop = bar_atop.I_Shape.I_L1
                            total_atop_sNode = True
                        End If
                        If bar_add.E_SNode = bar_atop.E_SNode And bar_atop.F_SType = 2 And bar_atop.D_Loc = 3 Then
                            L3_ATop1 = bar_atop.I_Shape.I_L1
                            total_atop_sNode1 = True
                        End If
                    Next


                    '___________________________Xac dinh hoanh do xR_________________________
                    Select Case bar_add.F_SType
                        ' Start types 1 and 3 again reuse the D_Loc 1 formulas.
                        Case 1 'shape 1
                            Dim xR As Decimal
                            xR = XR_Node(sNode) + Round_50(X_ClearSpan(sNode + 1) / SYS_Bar_Div_Bottom)

                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                        Case 3 'Shape
                            Dim xR As Decimal = XR_Node(sNode)
                            bar_add.I_Shape.A_Type = 1
                            bar_add.I_Shape.B_X1 = xR
                            bar_add.I_Shape.G_Xt1 = xR
                        Case 2
                            ' The support mapping matches D_Loc 2. L4_ATop2 is declared inside
                            ' this case, and support types 5 and 6 do not set it.
                            Dim LocBottom As Integer = SYS_Bar_Lov_Bottom
                            Dim L4_ATop2 As Decimal
                            Select Case Support_List(sNode).A_Type
                                Case 1, 7
                                    LocBottom = SYS_Bar_Loc_Bottom
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B
                                Case 2, 3
                                    LocBottom = SYS_Bar_Lov_Bottom
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B
                                Case 4
                                    LocBottom = SYS_Bar_Lod_Bottom
                                    L4_ATop2 = Support_List(sNode).B_Section.A_B
                                    'Xu trong truong hop goi
                                Case 5

                                Case 6

                            End Select

                            ' Extendable starts go to the Else branch. The SYS_CACH_TINH_NEO 2
                            ' inset stays at four SYS_Bar_Ao1, the same as D_Loc 2.
                            If Not Check_Can_Extend_Bottom_LeftNode(sNode) Then
                                If SYS_CACH_TINH_NEO = 2 Then
                                    bar_add.I_Shape.A_Type = 1
                                    bar_add.I_Shape.B_X1 = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao
                                Else
                                    Select Case Support_List(sNode).A_Type
                                        Case 1, 2, 7  'Neu la tu do, tua dau,tua tu

                                            Dim xR As Decimal
                                            ' For support types 1, 2 and 7 at this level, a
                                            ' straight start needs four SYS_Bar_Ao1 of spare
                                            ' width. Types 3 and 4 below use three.
                                            If L4_ATop2 >= LocBottom * Fi + 4 * SYS_Bar_Ao1 Then
                                                xR = XR_Node(sNode) - LocBottom * Fi
                                                bar_add.I_Shape.A_Type = 1
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.G_Xt1 = xR
                                            Else
                                                ' The bend points step from three to six SYS_Bar_Ao1
                                                ' past XL_Node(sNode), and the depth limits are B_H
                                                ' less five, six and seven SYS_Bar_Ao1. With B_H 500
                                                ' and Ao1 25, the first point needs temp + L1_main
                                                ' of at most 375.
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    xR = XL_Node(sNode) + 3 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 3 * SYS_Bar_Ao
                                                    bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                        xR = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao
                                                        bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                            xR = XL_Node(sNode) + 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao1)
                                                            ' The sixth point is taken without a depth check.
                                                            xR = XL_Node(sNode) + 6 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 6 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                bar_add.I_Shape.A_Type = 2
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.E_Y2 = y1 + temp
                                            End If


                                        ' Types 3 and 4 take the same steps and then cap the leg
                                        ' against the start span's depth.
                                        Case 3, 4  'tua chan ,goi, khop neo ,khop lap
                                            Dim xR As Decimal
                                            If L4_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xR = XR_Node(sNode) - LocBottom * Fi
                                                bar_add.I_Shape.A_Type = 1
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.G_Xt1 = xR
                                            Else
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    xR = XL_Node(sNode) + 3 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 3 * SYS_Bar_Ao
                                                    bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                        xR = XL_Node(sNode) + 4 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 4 * SYS_Bar_Ao
                                                        bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                            xR = XL_Node(sNode) + 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xR = XL_Node(sNode) + 6 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.G_Xt1 = XL_Node(sNode) + 6 * SYS_Bar_Ao
                                                            bar_add.I_Shape.I_L1 = Round_50(LocBottom * Fi - L4_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' The cap keeps the five SYS_Bar_Ao1 margin used at
                                                ' D_Loc 2. With B_H 500 and Ao1 25, the stored leg
                                                ' height cannot exceed 375.
                                                If temp > Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    temp = Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.I_L1 = Span_List(sNode + 1).B_Section.B_H - 5 * SYS_Bar_Ao
                                                End If

                                                bar_add.I_Shape.A_Type = 2
                                                bar_add.I_Shape.B_X1 = xR
                                                bar_add.I_Shape.E_Y2 = y1 + temp
                                            End If
                                    End Select
                                End If
                            Else
                                ' For an extendable start, the bar is straight, LocBottom * Fi
                                ' back from XR_Node(sNode).
                                Dim xR As Decimal = XR_Node(sNode) - LocBottom * Fi
                                bar_add.I_Shape.A_Type = 1
                                bar_add.I_Shape.B_X1 = xR
                                bar_add.I_Shape.G_Xt1 = xR
                            End If
                    End Select

                    'Xac dinh hoanh do xL
                    findsNode = False
                    ' The lengths are cleared before the end scans for the same reason as in D_Loc
                    ' 2: the scans assign only on a match.
                    total_atop_sNode = False
                    total_atop_sNode1 = False
                    L1_main = Nothing
                    L2_ATop = Nothing
                    L3_ATop1 = Nothing


                    ' Same end gathering as D_Loc 2, keyed on eNode and reading J_L2.
                    For k = 1 To Bar_Main_Top_Num
                        Dim bar_main As Bar_Main_Info = Bar_Main_Top_List(k)
                        'Neu tim thay thanh chinh cung thang hang tren cac goi tuong ung
                        If bar_add.G_ENode = bar_main.E_ENode Then

                            L1_main = bar_main.F_Shape.J_L2
                            findsNode = True
                            Exit For
                        End If
                    Next
                    For k = 1 To Bar_Add_Top_Num
                        Dim bar_atop As Bar_Add_Info = Bar_Add_Top_List(k)
                        If bar_add.G_ENode = bar_atop.G_ENode And bar_atop.H_EType = 2 And bar_atop.D_Loc = 2 Then
                            L2_ATop = bar_atop.I_Shape.J_L2
                            total_atop_sNode = True
                        End If
                        If bar_add.G_ENode = bar_atop.G_ENode And bar_atop.H_EType = 2 And bar_atop.D_Loc = 3 Then
                            L3_ATop1 = bar_atop.I_Shape.J_L2
                            total_atop_sNode1 = True
                        End If
                    Next

                    Select Case bar_add.H_EType
                        Case 1 'shape 1
                            Dim xL As Decimal
                            xL = XL_Node(eNode) - Round_50((X_ClearSpan(eNode) / SYS_Bar_Div_Bottom))
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                        Case 3 'shap
                            Dim xL As Decimal = XL_Node(eNode)
                            bar_add.I_Shape.C_X2 = xL
                            bar_add.I_Shape.H_Xt2 = xL
                        Case 2
                            ' LocBottom again starts at zero, so support types 5 and 6 end at
                            ' XL_Node(eNode) when extendable.
                            Dim LocBottom As Decimal = 0
                            Dim L6_ATop2 As Decimal = 0
                            Select Case Support_List(eNode).A_Type
                                Case 1, 7
                                    LocBottom = SYS_Bar_Loc_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 2, 3
                                    LocBottom = SYS_Bar_Lov_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 4
                                    LocBottom = SYS_Bar_Lod_Bottom
                                    L6_ATop2 = Support_List(eNode).B_Section.A_B
                                Case 5 'Lap trong truong hop goi thi ko can lam gi ca

                                Case 6 'Lap trong truong hop goi thi ko can lam gi ca

                            End Select


                            If Not Check_Can_Extend_Bottom_RightNode(eNode) Then
                                If SYS_CACH_TINH_NEO = 2 Then
                                    ' The SYS_CACH_TINH_NEO 2 inset is four SYS_Bar_Ao1 before
                                    ' XR_Node(eNode), unchanged from D_Loc 2, and A_Type is left
                                    ' alone.
                                    bar_add.I_Shape.C_X2 = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                Else
                                    Select Case Support_List(eNode).A_Type
                                        Case 1, 2, 7

                                            Dim xL As Decimal
                                            ' The end stays straight when the support width is at
                                            ' least LocBottom * Fi plus three SYS_Bar_Ao1.
                                            If L6_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xL = XL_Node(eNode) + LocBottom * Fi
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.H_Xt2 = xL
                                            Else
                                                ' The bend points step back from XR_Node(eNode) by
                                                ' three to six SYS_Bar_Ao1, against limits of B_H
                                                ' less five, six and seven SYS_Bar_Ao1. The last
                                                ' point is taken unchecked.
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    xL = XR_Node(eNode) - 3 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 3 * SYS_Bar_Ao
                                                    bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                        xL = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                                        bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                            xL = XR_Node(eNode) - 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xL = XR_Node(eNode) - 6 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 6 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' As at D_Loc 2, the end bend adds one to the type
                                                ' left by the start pass.
                                                bar_add.I_Shape.A_Type = bar_add.I_Shape.A_Type + 1 ' tang them 1 diem uon
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.F_Y3 = y1 + temp
                                            End If


                                        Case 3, 4
                                            Dim xL As Decimal
                                            ' Types 3 and 4 take the same steps and then cap the
                                            ' leg.
                                            If L6_ATop2 >= LocBottom * Fi + 3 * SYS_Bar_Ao1 Then
                                                xL = XL_Node(eNode) + LocBottom * Fi
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.H_Xt2 = xL
                                            Else
                                                Dim temp As Decimal = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao1)
                                                If Not findsNode Or temp + L1_main <= Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    xL = XR_Node(eNode) - 3 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 3 * SYS_Bar_Ao
                                                    bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + SYS_Bar_Ao)
                                                Else
                                                    temp = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao1)
                                                    If Not total_atop_sNode Or temp + L2_ATop <= Span_List(eNode).B_Section.B_H - 6 * SYS_Bar_Ao1 Then
                                                        xL = XR_Node(eNode) - 4 * SYS_Bar_Ao1
                                                        bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 4 * SYS_Bar_Ao
                                                        bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 2 * SYS_Bar_Ao)
                                                    Else
                                                        temp = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao1)
                                                        If Not total_atop_sNode1 Or temp + L3_ATop1 <= Span_List(eNode).B_Section.B_H - 7 * SYS_Bar_Ao1 Then
                                                            xL = XR_Node(eNode) - 5 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 5 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 3 * SYS_Bar_Ao)
                                                        Else
                                                            temp = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao1)
                                                            xL = XR_Node(eNode) - 6 * SYS_Bar_Ao1
                                                            bar_add.I_Shape.H_Xt2 = XR_Node(eNode) - 6 * SYS_Bar_Ao
                                                            bar_add.I_Shape.J_L2 = Round_50(LocBottom * Fi - L6_ATop2 + 4 * SYS_Bar_Ao)
                                                        End If
                                                    End If
                                                End If
                                                ' The cap on the end leg is B_H less five
                                                ' SYS_Bar_Ao1 for the height and B_H less five
                                                ' SYS_Bar_Ao for J_L2.
                                                If temp > Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1 Then
                                                    temp = Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao1
                                                    bar_add.I_Shape.J_L2 = Span_List(eNode).B_Section.B_H - 5 * SYS_Bar_Ao
                                                End If
                                                bar_add.I_Shape.A_Type = bar_add.I_Shape.A_Type + 1 ' tang them 1 diem uon
                                                bar_add.I_Shape.C_X2 = xL
                                                bar_add.I_Shape.F_Y3 = y1 + temp
                                            End If

                                    End Select
                                End If
                            Else
                                ' For an extendable end, the bar is straight to XL_Node(eNode) +
                                ' LocBottom * Fi.
                                Dim xL As Decimal = XL_Node(eNode) + LocBottom * Fi
                                bar_add.I_Shape.C_X2 = xL
                                bar_add.I_Shape.H_Xt2 = xL
                            End If
                    End Select
            End Select
            ' Stores the edited copy back into its slot. Without this, every change made to
            ' bar_add in this iteration would be lost when the next record is read.
            Bar_Add_Bottom_List(i) = bar_add
        Next

    End Sub
End Module
