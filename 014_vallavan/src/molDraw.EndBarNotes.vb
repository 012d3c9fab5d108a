' Draws the reinforcement notes at the two ends of the beam drawing: the first support (node 0)
' and the last support (node Span_Num), placed relative to the origin Xo, Yo. Each routine first
' fixes a label x-position Xn from that support's node coordinate. It then takes the first
' matching main bar and derives an anchor point X1, Y1 on it from its shape record. Next it checks
' for an additional bar at location 1: if one exists, a combined two-bar label is drawn, otherwise
' a single-bar label, and either way a leader on layer "LA.KHAC" runs from the label to the
' anchor. A second pass draws a separate label for an additional bar at location 2, with its
' leader on the opposite vertical side. All three routines only read the shared module lists,
' counts and SYS_D_TextH_SM.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Partial Module molDraw
    ''' <summary>
    ''' Labels the bottom bars at the first support. Xo and Yo are untyped parameters, so they
    ''' arrive as Object and the arithmetic below mixes them with Decimal values.
    ''' </summary>
    Public Sub Draw_End_Steel_Note_SNode_Bottom(ByVal Xo, ByVal Yo)
        Dim Xn As Decimal
        '---------1.VE NHAN GOI TUA DAU------- 
        If Support_List(0).A_Type = 3 Then Xn = (Xo + XL_Node(0) - 2 * SYS_D_TextH_SM) Else Xn = (Xo + XL_Node(0))
        Xn = Xn - 0.8 * SYS_D_TextH_SM
        '---1.1 VE GHI CHU THEP CHU THICH HE THANH CHONG CAT- 
        Dim fi1, n1, q1, fi2, n2, q2 As Integer
        Dim X1, Y1 As Decimal

        '--------------DUONG THANG CANH GHI CHU
        For J = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(J)
                If .D_SNode = 0 Then
                    fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                    If .F_Shape.A_Type = 1 Then
                        X1 = Xo + .F_Shape.B_X1
                        Y1 = Yo + .F_Shape.D_Y1
                    Else
                        ' The anchor stays on B_X1 for shape type 1, and for type 2 when I_L1 is
                        ' 0. Every other case moves it 1.5 text heights to the right. Example:
                        ' B_X1=20, Xo=0, height 2.5 gives X1=23.75.
                        If .F_Shape.A_Type = 2 And .F_Shape.I_L1 = 0 Then
                            X1 = Xo + .F_Shape.B_X1
                            Y1 = Yo + .F_Shape.D_Y1
                        Else
                            X1 = Xo + .F_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                            Y1 = Yo + .F_Shape.D_Y1
                        End If
                    End If
                    Exit For
                End If
            End With
        Next
        '-------KIEM TRA COT CO THEP THANH HOA KHONG
        Dim Order_Extra_bar As Boolean
        Order_Extra_bar = False
        ' Only an additional bar at the start node with D_Loc 1 and F_SType 2 counts. Its fields
        ' go into the second label set fi2/n2/q2, which the combined label needs.
        For J = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(J)
                If .E_SNode = 0 And .D_Loc = 1 And .F_SType = 2 Then
                    fi2 = .A_Label : n2 = .B_Fi : q2 = .C_Quantity
                    Order_Extra_bar = True
                    Exit For
                End If
            End With
        Next
        ' The leader starts 0.72 text heights left of and 1.44 below the anchor, which is also
        ' where the label ends. Example: anchor (50,10), height 2.5 gives a leader from (48.2,6.4)
        ' to (50,10).
        If Order_Extra_bar Then
            Add_Bar_Label_by_2_Point_2(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, fi1, n1, q1, fi2, n2, q2, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        Else
            Add_Bar_Label_by_2_Point(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, fi1, n1, q1, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If

        '-------THANH HOA Ở VỊ TRÍ THEP CHU 2 
        Order_Extra_bar = False
        For J = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(J)
                If .E_SNode = 0 And .D_Loc = 2 And .F_SType = 2 Then
                    fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                    If .I_Shape.A_Type = 1 Then
                        X1 = Xo + .I_Shape.B_X1
                        Y1 = Yo + .I_Shape.D_Y1
                    Else
                        If .I_Shape.A_Type = 2 And .I_Shape.I_L1 = 0 Then
                            X1 = Xo + .I_Shape.B_X1
                            Y1 = Yo + .I_Shape.D_Y1
                        Else
                            X1 = Xo + .I_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                            Y1 = Yo + .I_Shape.D_Y1
                        End If
                    End If
                    Order_Extra_bar = True
                    Exit For
                End If
            End With
        Next
        ' For the location-2 bar, the leader goes upward (+1.44 heights) from its I_Shape anchor,
        ' the opposite side from the location-1 note below.
        If Order_Extra_bar Then
            Add_Bar_Label_by_2_Point(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, fi1, n1, q1, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the bottom routine for top bars, with the vertical directions swapped: location 1
    ''' leads upward and location 2 leads downward.
    ''' </summary>
    Public Sub Draw_End_Steel_Note_SNode_Top(ByVal Xo, ByVal Yo)
        Dim Xn As Decimal
        '---------1.VE NHAN GOI TUA DAU------- 
        If Support_List(0).A_Type = 3 Then Xn = (Xo + XL_Node(0) - 2 * SYS_D_TextH_SM) Else Xn = (Xo + XL_Node(0))
        Xn = Xn - 0.8 * SYS_D_TextH_SM
        '---1.1 VE GHI CHU THEP CHU THICH HE THANH CHONG CAT- 
        Dim fi1, n1, q1, fi2, n2, q2 As Integer
        Dim X1, Y1 As Decimal

        '--------------DUONG THANG CANH GHI CHU
        For J = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(J)
                If .D_SNode = 0 Then
                    fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                    If .F_Shape.A_Type = 1 Then
                        X1 = Xo + .F_Shape.B_X1
                        Y1 = Yo + .F_Shape.D_Y1
                    Else
                        If .F_Shape.A_Type = 2 And .F_Shape.I_L1 = 0 Then
                            X1 = Xo + .F_Shape.B_X1
                            Y1 = Yo + .F_Shape.D_Y1
                        Else
                            X1 = Xo + .F_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                            Y1 = Yo + .F_Shape.D_Y1
                        End If
                    End If
                    Exit For
                End If
            End With
        Next
        '-------KIEM TRA COT CO THEP THANH HOA KHONG
        Dim Order_Extra_bar As Boolean
        Order_Extra_bar = False
        For J = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(J)
                ' Unlike the bottom routine, this match tests only E_SNode and D_Loc, so any
                ' additional top bar at location 1 qualifies whatever its type field holds.
                If .E_SNode = 0 And .D_Loc = 1 Then
                    fi2 = .A_Label : n2 = .B_Fi : q2 = .C_Quantity
                    Order_Extra_bar = True
                    Exit For
                End If
            End With
        Next
        ' The +1.44 offset puts the label above the bar. Changing its sign here also requires
        ' changing the matching Add_Line start point so the two stay joined.
        If Order_Extra_bar Then
            Add_Bar_Label_by_2_Point_2(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, fi1, n1, q1, fi2, n2, q2, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        Else
            Add_Bar_Label_by_2_Point(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, fi1, n1, q1, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If

        '-------THANH HOA Ở VỊ TRÍ THEP CHU 2 
        Order_Extra_bar = False
        For J = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(J)
                If .E_SNode = 0 And .D_Loc = 2 Then
                    fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                    If .I_Shape.A_Type = 1 Then
                        X1 = Xo + .I_Shape.B_X1
                        Y1 = Yo + .I_Shape.D_Y1
                    Else
                        If .I_Shape.A_Type = 2 And .I_Shape.I_L1 = 0 Then
                            X1 = Xo + .I_Shape.B_X1
                            Y1 = Yo + .I_Shape.D_Y1
                        Else
                            X1 = Xo + .I_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                            Y1 = Yo + .I_Shape.D_Y1
                        End If
                    End If
                    Order_Extra_bar = True
                    Exit For
                End If
            End With
        Next
        ' The location-2 top note leads downward, keeping it clear of the location-1 note above.
        If Order_Extra_bar Then
            Add_Bar_Label_by_2_Point(Xn, X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, fi1, n1, q1, True)
            Add_Line(X1 - 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If


    End Sub

    '--------------------------------------------------------------------
    Public Sub Draw_End_Steel_Note_ENode_Bottom(ByVal Xo, ByVal Yo)
        Dim Xn As Decimal
        '---------1.VE NHAN GOI TUA CUOI------- 
        If Support_List(Span_Num).A_Type = 3 Then Xn = (Xo + XR_Node(Span_Num) + 2 * SYS_D_TextH_SM) Else Xn = (Xo + XR_Node(Span_Num))
        Xn = Xn + 0.8 * SYS_D_TextH_SM
        '--1.1 VE GHI CHU THEP CHU THICH HE THANH CHONG CAT-------
        Dim fi1, n1, q1, fi2, n2, q2 As Integer
        Dim X1, Y1 As Decimal

        For J = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(J)
                ' At the end node, the bar is matched on E_ENode = Span_Num, and its end
                ' coordinate C_X2 and length J_L2 take the place of B_X1 and I_L1.
                If .E_ENode = Span_Num Then
                    fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                    If .F_Shape.A_Type = 1 Then
                        X1 = Xo + .F_Shape.C_X2
                        Y1 = Yo + .F_Shape.D_Y1
                    Else
                        If .F_Shape.A_Type = 2 And .F_Shape.J_L2 = 0 Then
                            X1 = Xo + .F_Shape.C_X2
                            Y1 = Yo + .F_Shape.D_Y1
                        Else
                            ' Here the 1.5-height shift goes left, pulling the anchor inward from
                            ' the bar end. Example: C_X2=380, height 2.5 gives X1=376.25.
                            X1 = Xo + .F_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                            Y1 = Yo + .F_Shape.D_Y1
                        End If
                    End If
                    Exit For
                End If
            End With
        Next
        '-------KIEM TRA COT CO THEP THANH HOA KHONG
        Dim Order_Extra_bar As Boolean
        Order_Extra_bar = False
        For J = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(J)
                ' An additional bottom bar must end at the last node with D_Loc 1 and H_EType 2.
                ' The first bar meeting all three conditions ends the search.
                If .G_ENode = Span_Num Then
                    If .D_Loc = 1 And .H_EType = 2 Then
                        fi2 = .A_Label : n2 = .B_Fi : q2 = .C_Quantity
                        Order_Extra_bar = True
                        Exit For
                    End If
                End If
            End With
        Next
        If Order_Extra_bar Then
            ' The x arguments are swapped compared with the start-node routines: the anchor side
            ' comes first and Xn second, so the label runs rightward toward Xn. The final flag is
            ' False here, where the start-node calls pass True.
            Add_Bar_Label_by_2_Point_2(X1 + 0.72 * SYS_D_TextH_SM, Xn, Y1 - 1.44 * SYS_D_TextH_SM, fi1, n1, q1, fi2, n2, q2, False)
            Add_Line(X1 + 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        Else
            Add_Bar_Label_by_2_Point(X1 + 0.72 * SYS_D_TextH_SM, Xn, Y1 - 1.44 * SYS_D_TextH_SM, fi1, n1, q1, False)
            Add_Line(X1 + 0.72 * SYS_D_TextH_SM, Y1 - 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If

        '-----THEP THANH HOA Ở VỌ TRÍ THEP CHU 2
        Order_Extra_bar = False
        ' This second pass also overwrites fi1/n1/q1 and X1/Y1 with the location-2 bar's values,
        ' using its I_Shape end coordinate.
        For J = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(J)
                If .G_ENode = Span_Num Then
                    If .D_Loc = 2 And .H_EType = 2 Then
                        fi1 = .A_Label : n1 = .B_Fi : q1 = .C_Quantity
                        If .I_Shape.A_Type = 1 Then
                            X1 = Xo + .I_Shape.C_X2
                            Y1 = Yo + .I_Shape.D_Y1
                        Else
                            If .I_Shape.A_Type = 2 And .I_Shape.J_L2 = 0 Then
                                X1 = Xo + .I_Shape.C_X2
                                Y1 = Yo + .I_Shape.D_Y1
                            Else
                                X1 = Xo + .I_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                                Y1 = Yo + .I_Shape.D_Y1
                            End If
                        End If
                        Order_Extra_bar = True
                        Exit For
                    End If
                End If
            End With
        Next
        If Order_Extra_bar Then
            ' The location-2 note leads upward, 0.72 heights right of the anchor, which mirrors
            ' the start-node bottom layout.
            Add_Bar_Label_by_2_Point(X1 + 0.72 * SYS_D_TextH_SM, Xn, Y1 + 1.44 * SYS_D_TextH_SM, fi1, n1, q1, False)
            Add_Line(X1 + 0.72 * SYS_D_TextH_SM, Y1 + 1.44 * SYS_D_TextH_SM, X1, Y1, "LA.KHAC")
        End If
    End Sub
End Module
