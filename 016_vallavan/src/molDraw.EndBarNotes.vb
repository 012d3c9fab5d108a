' Draws the rebar callout notes at the two free ends of a beam drawing: the bottom and top bars at
' the start node, and the bottom bars at the end node. Each routine first works out a horizontal
' text anchor Xj from the support's node position, MD_N and the small text height. It then takes
' the first main bar that touches that node and finds its end point on the bar shape. It writes a
' one-bar or two-bar label there and draws a leader line from the label corner to that point. A
' second pass labels the first additional bar at D_Loc 2 on the opposite side of the bar. All data
' comes from module-level state: Support_List, XL_Node/XR_Node, Span_Num, the main and additional
' bar lists with their counts, SYS_D_TextH_SM and MD_N.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Partial Module molDraw
    ''' <summary>
    ''' Xo and Yo are untyped parameters, so they are Object and every sum with them is late-bound;
    ''' they shift the stored shape coordinates to the drawing origin.
    ''' </summary>
    Public Sub Draw_End_Steel_Note_SNode_Bottom(ByVal Xo, ByVal Yo)
        Dim Xj As Decimal, Label, Fi, Quantity As Integer
        Dim XX, YY As Decimal
        Dim Label_add, Fi_add, Quantity_add As Integer
        Dim k, i As Integer
        Dim check_continue As Boolean

        ' Support type 3 moves the anchor a further two text heights outward. For example, with Xo
        ' = 100, XL_Node(0) = 0, SYS_D_TextH_SM = 2.5 and MD_N = 5, Xj = 100 - 5 - 5 = 90; for any
        ' other type Xj = 95.
        Select Case Support_List(0).A_Type
            Case 3 'Free end
                Xj = Xo + XL_Node(0) - 2 * SYS_D_TextH_SM
            Case Else
                Xj = Xo + XL_Node(0)
        End Select
        Xj = Xj - MD_N

        ' Only the first main bottom bar whose start node D_SNode is 0 is used. If none matches,
        ' Label, Fi, Quantity, XX and YY keep their default of zero, and the note is still drawn
        ' at that point.
        For k = 1 To Bar_Main_Bottom_Num
            If Bar_Main_Bottom_List(k).D_SNode = 0 Then
                Label = Bar_Main_Bottom_List(k).A_Label
                Fi = Bar_Main_Bottom_List(k).B_Fi
                Quantity = Bar_Main_Bottom_List(k).C_Quantity
                'Shape
                If Bar_Main_Bottom_List(k).F_Shape.A_Type = 1 Then
                    XX = Xo + Bar_Main_Bottom_List(k).F_Shape.B_X1
                    YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                Else
                    If Bar_Main_Bottom_List(k).F_Shape.A_Type = 2 And Bar_Main_Bottom_List(k).F_Shape.I_L1 = 0 Then
                        XX = Xo + Bar_Main_Bottom_List(k).F_Shape.B_X1
                        YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                    Else
                        XX = Xo + Bar_Main_Bottom_List(k).F_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                        YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                    End If
                End If
                Exit For
            End If
        Next

        ' Only the first additional bottom bar at node 0 with D_Loc 1 and F_SType 2 is looked at.
        ' Just its label, diameter and count are kept, and they are merged into the main bar's
        ' note rather than given their own leader.
        check_continue = False
        For i = 1 To Bar_Add_Bottom_Num
            If Bar_Add_Bottom_List(i).E_SNode = 0 And Bar_Add_Bottom_List(i).D_Loc = 1 And Bar_Add_Bottom_List(i).F_SType = 2 Then
                Label_add = Bar_Add_Bottom_List(i).A_Label
                Fi_add = Bar_Add_Bottom_List(i).B_Fi
                Quantity_add = Bar_Add_Bottom_List(i).C_Quantity
                check_continue = True
                Exit For
            End If
        Next
        ' Both branches put the label corner 0.72 text heights left of and 1.44 below the bar
        ' point, e.g. 1.8 and 3.6 for a text height of 2.5. The True flag is passed in both cases,
        ' and the same leader is drawn either way.
        If check_continue = False Then
            Call Add_Bar_Label_by_2_Point(Xj, XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        Else
            Call Add_Bar_Label_by_2_Point_2(Xj, XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, Label_add, Fi_add, Quantity_add, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If

        ' This second pass reuses Label, Fi, Quantity, XX and YY, so it has to run after the main
        ' note is drawn. It picks the first D_Loc 2 bar with F_SType 2 and uses its I_Shape
        ' instead of F_Shape.
        check_continue = False
        For i = 1 To Bar_Add_Bottom_Num
            If Bar_Add_Bottom_List(i).E_SNode = 0 And Bar_Add_Bottom_List(i).D_Loc = 2 And Bar_Add_Bottom_List(i).F_SType = 2 Then
                Label = Bar_Add_Bottom_List(i).A_Label
                Fi = Bar_Add_Bottom_List(i).B_Fi
                Quantity = Bar_Add_Bottom_List(i).C_Quantity
                'Shape
                If Bar_Add_Bottom_List(i).I_Shape.A_Type = 1 Then
                    XX = Xo + Bar_Add_Bottom_List(i).I_Shape.B_X1
                    YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                Else
                    If Bar_Add_Bottom_List(i).I_Shape.A_Type = 2 And Bar_Add_Bottom_List(i).I_Shape.I_L1 = 0 Then
                        XX = Xo + Bar_Add_Bottom_List(i).I_Shape.B_X1
                        YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                    Else
                        XX = Xo + Bar_Add_Bottom_List(i).I_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                        YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                    End If
                End If
                check_continue = True
                Exit For
            End If
        Next
        ' The D_Loc 2 note is placed 1.44 text heights above its bar point, on the opposite side
        ' from the main bottom note.
        If check_continue = True Then
            Call Add_Bar_Label_by_2_Point(Xj, XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as the bottom start-node routine on the top bar lists, with the
    ''' vertical offsets flipped. The main note sits above its bar point and the D_Loc 2 note sits
    ''' below it.
    ''' </summary>
    Public Sub Draw_End_Steel_Note_SNode_Top(ByVal Xo, ByVal Yo)
        Dim Xj As Decimal, Label, Fi, Quantity As Integer
        Dim XX, YY As Decimal
        Dim Label_add, Fi_add, Quantity_add As Integer
        Dim k, i As Integer
        Dim check_continue As Boolean

        Select Case Support_List(0).A_Type
            Case 3 'Free end
                Xj = Xo + XL_Node(0) - 2 * SYS_D_TextH_SM
            Case Else
                Xj = Xo + XL_Node(0)
        End Select
        Xj = Xj - MD_N

        For k = 1 To Bar_Main_Top_Num
            If Bar_Main_Top_List(k).D_SNode = 0 Then
                Label = Bar_Main_Top_List(k).A_Label
                Fi = Bar_Main_Top_List(k).B_Fi
                Quantity = Bar_Main_Top_List(k).C_Quantity
                'Shape
                If Bar_Main_Top_List(k).F_Shape.A_Type = 1 Then
                    XX = Xo + Bar_Main_Top_List(k).F_Shape.B_X1
                    YY = Yo + Bar_Main_Top_List(k).F_Shape.D_Y1
                Else
                    If Bar_Main_Top_List(k).F_Shape.A_Type = 2 And Bar_Main_Top_List(k).F_Shape.I_L1 = 0 Then
                        XX = Xo + Bar_Main_Top_List(k).F_Shape.B_X1
                        YY = Yo + Bar_Main_Top_List(k).F_Shape.D_Y1
                    Else
                        XX = Xo + Bar_Main_Top_List(k).F_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                        YY = Yo + Bar_Main_Top_List(k).F_Shape.D_Y1
                    End If
                End If
                Exit For
            End If
        Next

        check_continue = False
        For i = 1 To Bar_Add_Top_Num
            ' Unlike the bottom routine, this test does not check F_SType, so any D_Loc 1 top bar
            ' starting at node 0 joins the main label.
            If Bar_Add_Top_List(i).E_SNode = 0 And Bar_Add_Top_List(i).D_Loc = 1 Then
                Label_add = Bar_Add_Top_List(i).A_Label
                Fi_add = Bar_Add_Top_List(i).B_Fi
                Quantity_add = Bar_Add_Top_List(i).C_Quantity
                check_continue = True
                Exit For
            End If
        Next
        If check_continue = False Then
            Call Add_Bar_Label_by_2_Point(Xj, XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        Else
            Call Add_Bar_Label_by_2_Point_2(Xj, XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, Label_add, Fi_add, Quantity_add, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If

        check_continue = False
        For i = 1 To Bar_Add_Top_Num
            ' The D_Loc 2 search also skips the F_SType test. The first matching top bar gets its
            ' own note, with a leader that rises to the bar from 1.44 text heights below.
            If Bar_Add_Top_List(i).E_SNode = 0 And Bar_Add_Top_List(i).D_Loc = 2 Then
                Label = Bar_Add_Top_List(i).A_Label
                Fi = Bar_Add_Top_List(i).B_Fi
                Quantity = Bar_Add_Top_List(i).C_Quantity
                'Shape
                If Bar_Add_Top_List(i).I_Shape.A_Type = 1 Then
                    XX = Xo + Bar_Add_Top_List(i).I_Shape.B_X1
                    YY = Yo + Bar_Add_Top_List(i).I_Shape.D_Y1
                Else
                    If Bar_Add_Top_List(i).I_Shape.A_Type = 2 And Bar_Add_Top_List(i).I_Shape.I_L1 = 0 Then
                        XX = Xo + Bar_Add_Top_List(i).I_Shape.B_X1
                        YY = Yo + Bar_Add_Top_List(i).I_Shape.D_Y1
                    Else
                        XX = Xo + Bar_Add_Top_List(i).I_Shape.B_X1 + 1.5 * SYS_D_TextH_SM
                        YY = Yo + Bar_Add_Top_List(i).I_Shape.D_Y1
                    End If
                End If
                check_continue = True
                Exit For
            End If
        Next
        If check_continue = True Then
            Call Add_Bar_Label_by_2_Point(Xj, XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, True)
            'Add Line
            Call Add_Line(XX - 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the bottom start-node routine for the far end. It uses Support_List(Span_Num),
    ''' XR_Node(Span_Num), the bars' end nodes and their X2 coordinates, and all horizontal offsets
    ''' point the other way.
    ''' </summary>
    Public Sub Draw_End_Steel_Note_ENode_Bottom(ByVal Xo, ByVal Yo)
        Dim Xj As Decimal, Label, Fi, Quantity As Integer
        Dim XX, YY As Decimal
        Dim Label_add, Fi_add, Quantity_add As Integer
        Dim k, i As Integer
        Dim check_continue As Boolean

        ' Here the anchor moves right. For example, with Xo = 100, XR_Node(Span_Num) = 600, type
        ' 3, SYS_D_TextH_SM = 2.5 and MD_N = 5, Xj = 100 + 600 + 5 + 5 = 710.
        Select Case Support_List(Span_Num).A_Type
            Case 3 'Free end
                Xj = Xo + XR_Node(Span_Num) + 2 * SYS_D_TextH_SM
            Case Else
                Xj = Xo + XR_Node(Span_Num)
        End Select
        Xj = Xj + MD_N

        ' The first main bottom bar whose E_ENode equals Span_Num is used. For hooked or bent
        ' shapes, other than type 1 and type 2 with zero end leg J_L2, the point moves 1.5 text
        ' heights left from C_X2, back into the span.
        For k = 1 To Bar_Main_Bottom_Num
            If Bar_Main_Bottom_List(k).E_ENode = Span_Num Then
                Label = Bar_Main_Bottom_List(k).A_Label
                Fi = Bar_Main_Bottom_List(k).B_Fi
                Quantity = Bar_Main_Bottom_List(k).C_Quantity
                'Shape
                If Bar_Main_Bottom_List(k).F_Shape.A_Type = 1 Then
                    XX = Xo + Bar_Main_Bottom_List(k).F_Shape.C_X2
                    YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                Else
                    If Bar_Main_Bottom_List(k).F_Shape.A_Type = 2 And Bar_Main_Bottom_List(k).F_Shape.J_L2 = 0 Then
                        XX = Xo + Bar_Main_Bottom_List(k).F_Shape.C_X2
                        YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                    Else
                        XX = Xo + Bar_Main_Bottom_List(k).F_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                        YY = Yo + Bar_Main_Bottom_List(k).F_Shape.D_Y1
                    End If
                End If
                Exit For
            End If
        Next

        check_continue = False
        ' The additional bar must end at Span_Num and have D_Loc 1 and H_EType 2. The outer node
        ' test and the inner test together act as one combined condition.
        For i = 1 To Bar_Add_Bottom_Num
            If Bar_Add_Bottom_List(i).G_ENode = Span_Num Then
                If Bar_Add_Bottom_List(i).D_Loc = 1 And Bar_Add_Bottom_List(i).H_EType = 2 Then
                    Label_add = Bar_Add_Bottom_List(i).A_Label
                    Fi_add = Bar_Add_Bottom_List(i).B_Fi
                    Quantity_add = Bar_Add_Bottom_List(i).C_Quantity
                    check_continue = True
                    Exit For
                End If
            End If
        Next
        ' The label is given its x range as the bar-side point first and Xj second, with False,
        ' the reverse of the start-node calls. Its corner is 0.72 text heights right of and 1.44
        ' below the bar point.
        If check_continue = False Then
            Call Add_Bar_Label_by_2_Point(XX + 0.72 * SYS_D_TextH_SM, Xj, YY - 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, False)
            'Add Line
            Call Add_Line(XX + 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        Else
            Call Add_Bar_Label_by_2_Point_2(XX + 0.72 * SYS_D_TextH_SM, Xj, YY - 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, Label_add, Fi_add, Quantity_add, False)
            'Add Line
            Call Add_Line(XX + 0.72 * SYS_D_TextH_SM, YY - 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If

        ' This pass again overwrites the main bar's label values and point. It uses the first
        ' D_Loc 2, H_EType 2 bar at Span_Num, with its I_Shape end at C_X2.
        check_continue = False
        For i = 1 To Bar_Add_Bottom_Num
            If Bar_Add_Bottom_List(i).G_ENode = Span_Num Then
                If Bar_Add_Bottom_List(i).D_Loc = 2 And Bar_Add_Bottom_List(i).H_EType = 2 Then
                    Label = Bar_Add_Bottom_List(i).A_Label
                    Fi = Bar_Add_Bottom_List(i).B_Fi
                    Quantity = Bar_Add_Bottom_List(i).C_Quantity
                    'Shape
                    If Bar_Add_Bottom_List(i).I_Shape.A_Type = 1 Then
                        XX = Xo + Bar_Add_Bottom_List(i).I_Shape.C_X2
                        YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                    Else
                        If Bar_Add_Bottom_List(i).I_Shape.A_Type = 2 And Bar_Add_Bottom_List(i).I_Shape.J_L2 = 0 Then
                            XX = Xo + Bar_Add_Bottom_List(i).I_Shape.C_X2
                            YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                        Else
                            XX = Xo + Bar_Add_Bottom_List(i).I_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                            YY = Yo + Bar_Add_Bottom_List(i).I_Shape.D_Y1
                        End If
                    End If
                    check_continue = True
                    Exit For
                End If
            End If
        Next
        ' Drawn only when such a bar was found, with the label corner 1.44 text heights above the
        ' bar end, opposite the main bottom note.
        If check_continue = True Then
            Call Add_Bar_Label_by_2_Point(XX + 0.72 * SYS_D_TextH_SM, Xj, YY + 1.44 * SYS_D_TextH_SM, Label, Fi, Quantity, False)
            'Add Line
            Call Add_Line(XX + 0.72 * SYS_D_TextH_SM, YY + 1.44 * SYS_D_TextH_SM, XX, YY, LA_KHAC())
        End If
    End Sub

End Module
