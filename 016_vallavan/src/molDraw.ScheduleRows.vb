' Builds the bar schedule for one beam in the shared molThongKe.TK_List table. It writes one
' header row for the beam, then one row for each bar label from 1 to Bar_Label_Num. For each label
' it scans the reinforcement collections in a fixed order: main and added bottom bars, main and
' added top bars, typical top bars, stirrups and sub stirrups, hung bars, typical middle bars and
' their ties, and, when enabled, CONKE corner bars. Every entry carrying that label writes into
' the same row. Counts are summed with +=, while shape code, diameter and leg lengths are
' overwritten, so the last matching entry in that order sets them. The span, support, node and bar
' lists must already be filled before this runs.
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Partial Module molDraw
    
    ''' <summary>
    ''' Each row is claimed by bumping the TK_Num counter before it is filled, so the bar rows
    ''' follow the header in ascending label order.
    ''' </summary>
    Public Sub Thong_Ke_Collected(Xo As Double, Yo As Double)
        molThongKe.TK_Num += 1
        ' Header row: A_Symbol 1 marks the beam itself, as opposed to the A_Symbol 2 bar rows
        ' below. E_SL carries the beam count, and the D_Fi slot holds the concrete volume instead
        ' of a diameter.
        With molThongKe.TK_List(molThongKe.TK_Num)
            .A_Symbol = 1
            .B_Name = General_Info.A_Label
            .E_SL = General_Info.C_Quantity
            .D_Fi = Full_Beam_Concrete_Volumn()
        End With
        ' A row is claimed for every label from 1 to Bar_Label_Num, even when no collection uses
        ' that label. With Bar_Label_Num = 0 only the header row is written.
        For i = 1 To Bar_Label_Num
            TK_Num += 1
            ' Every collection below adds into E_SL, so it must start at zero here. The other
            ' fields are not cleared, and they keep what the slot already held until a matching
            ' entry overwrites them.
            TK_List(TK_Num).E_SL = 0 '!
            For j = 1 To Bar_Main_Bottom_Num
                With Bar_Main_Bottom_List(j)
                    ' Several bottom bars may share a label. Their quantities add up in one row,
                    ' and the shape fields come from the last of them in list order.
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .D_Fi = Bar_Main_Bottom_List(j).B_Fi
                            .E_SL += Bar_Main_Bottom_List(j).C_Quantity
                            ' Shape type 1 maps to schedule code 1, type 2 to code 5 and type 3 to
                            ' code 8. Any other type leaves C_Type and the legs untouched. In all
                            ' three cases G_L2 is the distance between the two x ends; for
                            ' example, Xt1 = 250 and Xt2 = 6250 give 6000.
                            Select Case Bar_Main_Bottom_List(j).F_Shape.A_Type
                                Case 1 '————
                                    .C_Type = 1
                                    .G_L2 = Bar_Main_Bottom_List(j).F_Shape.H_Xt2 - Bar_Main_Bottom_List(j).F_Shape.G_Xt1

                                Case 2 'Rut dau
                                    .C_Type = 5
                                    .G_L2 = Bar_Main_Bottom_List(j).F_Shape.H_Xt2 - Bar_Main_Bottom_List(j).F_Shape.G_Xt1
                                    ' When I_L1 is zero, F_L1 falls back to J_L2, so the bent leg
                                    ' comes from whichever field is set. If both are zero, F_L1 is
                                    ' 0.
                                    If Bar_Main_Bottom_List(j).F_Shape.I_L1 = 0 Then
                                        .F_L1 = Bar_Main_Bottom_List(j).F_Shape.J_L2
                                    Else
                                        .F_L1 = Bar_Main_Bottom_List(j).F_Shape.I_L1
                                    End If

                                Case 3 'U
                                    .C_Type = 8
                                    .G_L2 = Bar_Main_Bottom_List(j).F_Shape.H_Xt2 - Bar_Main_Bottom_List(j).F_Shape.G_Xt1
                                    ' The U shape keeps both legs, I_L1 into F_L1 and J_L2 into
                                    ' H_L3, with no fallback between them.
                                    .F_L1 = Bar_Main_Bottom_List(j).F_Shape.I_L1
                                    .H_L3 = Bar_Main_Bottom_List(j).F_Shape.J_L2
                            End Select
                        End With
                    End If
                End With
            Next
            '####Add_bottom
            For j = 1 To Bar_Add_Bottom_Num
                ' Added bottom bars use the same mapping as the main bars, but they read their
                ' geometry from I_Shape instead of F_Shape.
                With Bar_Add_Bottom_List(j)
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .D_Fi = Bar_Add_Bottom_List(j).B_Fi
                            .E_SL += Bar_Add_Bottom_List(j).C_Quantity
                            Select Case Bar_Add_Bottom_List(j).I_Shape.A_Type
                                Case 1 '————
                                    .C_Type = 1
                                    .G_L2 = Bar_Add_Bottom_List(j).I_Shape.H_Xt2 - Bar_Add_Bottom_List(j).I_Shape.G_Xt1

                                Case 2 'Rut dau
                                    .C_Type = 5
                                    .G_L2 = Bar_Add_Bottom_List(j).I_Shape.H_Xt2 - Bar_Add_Bottom_List(j).I_Shape.G_Xt1
                                    If Bar_Add_Bottom_List(j).I_Shape.I_L1 = 0 Then
                                        .F_L1 = Bar_Add_Bottom_List(j).I_Shape.J_L2
                                    Else
                                        .F_L1 = Bar_Add_Bottom_List(j).I_Shape.I_L1
                                    End If

                                Case 3 'U
                                    .C_Type = 8
                                    .G_L2 = Bar_Add_Bottom_List(j).I_Shape.H_Xt2 - Bar_Add_Bottom_List(j).I_Shape.G_Xt1
                                    .F_L1 = Bar_Add_Bottom_List(j).I_Shape.I_L1
                                    .H_L3 = Bar_Add_Bottom_List(j).I_Shape.J_L2
                            End Select
                        End With
                    End If
                End With
            Next
            ' Main top bars use the same label test and shape mapping, reading F_Shape.
            For j = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(j)
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .D_Fi = Bar_Main_Top_List(j).B_Fi
                            .E_SL += Bar_Main_Top_List(j).C_Quantity
                            Select Case Bar_Main_Top_List(j).F_Shape.A_Type
                                Case 1 '————
                                    .C_Type = 1
                                    .G_L2 = Bar_Main_Top_List(j).F_Shape.H_Xt2 - Bar_Main_Top_List(j).F_Shape.G_Xt1

                                Case 2 'Rut dau
                                    .C_Type = 5
                                    .G_L2 = Bar_Main_Top_List(j).F_Shape.H_Xt2 - Bar_Main_Top_List(j).F_Shape.G_Xt1
                                    If Bar_Main_Top_List(j).F_Shape.I_L1 = 0 Then
                                        .F_L1 = Bar_Main_Top_List(j).F_Shape.J_L2
                                    Else
                                        .F_L1 = Bar_Main_Top_List(j).F_Shape.I_L1
                                    End If

                                Case 3 'U
                                    .C_Type = 8
                                    .G_L2 = Bar_Main_Top_List(j).F_Shape.H_Xt2 - Bar_Main_Top_List(j).F_Shape.G_Xt1
                                    .F_L1 = Bar_Main_Top_List(j).F_Shape.I_L1
                                    .H_L3 = Bar_Main_Top_List(j).F_Shape.J_L2
                            End Select
                        End With
                    End If
                End With
            Next
            '------------------get Bar_Add_Top----------------------
            For j = 1 To Bar_Add_Top_Num
                ' Added top bars again read I_Shape rather than F_Shape.
                With Bar_Add_Top_List(j)
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .D_Fi = Bar_Add_Top_List(j).B_Fi
                            .E_SL += Bar_Add_Top_List(j).C_Quantity
                            Select Case Bar_Add_Top_List(j).I_Shape.A_Type
                                Case 1 '————
                                    .C_Type = 1
                                    .G_L2 = Bar_Add_Top_List(j).I_Shape.H_Xt2 - Bar_Add_Top_List(j).I_Shape.G_Xt1

                                Case 2 'Rut dau
                                    .C_Type = 5
                                    .G_L2 = Bar_Add_Top_List(j).I_Shape.H_Xt2 - Bar_Add_Top_List(j).I_Shape.G_Xt1
                                    If Bar_Add_Top_List(j).I_Shape.I_L1 = 0 Then
                                        .F_L1 = Bar_Add_Top_List(j).I_Shape.J_L2
                                    Else
                                        .F_L1 = Bar_Add_Top_List(j).I_Shape.I_L1
                                    End If

                                Case 3 'U
                                    .C_Type = 8
                                    .G_L2 = Bar_Add_Top_List(j).I_Shape.H_Xt2 - Bar_Add_Top_List(j).I_Shape.G_Xt1
                                    .F_L1 = Bar_Add_Top_List(j).I_Shape.I_L1
                                    .H_L3 = Bar_Add_Top_List(j).I_Shape.J_L2
                            End Select
                        End With
                    End If
                End With
            Next
        '----------Get_Bar_Typical_Top_List
            For j = 1 To Span_Num
                With Bar_Typical_Top_List(j)
                    ' Disabled typical top entries are skipped before the label test. Each enabled
                    ' span adds a pair of straight bars of the system diameter, so a label used on
                    ' three spans adds 6.
                    If .B_Status = False Then Continue For
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .C_Type = 1
                            .D_Fi = SYS_Bar_Typical_Top_Fi
                            .E_SL += 2
                            .G_L2 = Bar_Typical_Top_List(j).E_Shape.H_Xt2 - Bar_Typical_Top_List(j).E_Shape.G_Xt1 'do dai 1 thanh
                        End With
                    End If
                End With
            Next
            '-------------Get_Stirrup_List
            For j = 1 To Span_Num
                ' A stirrup count num is worked out for every span first, and it only reaches the
                ' schedule if the span's label matches further down. How it is counted depends on
                ' C_Distr_Type.
                With Stirrup_List(j)
                    Dim A1 = X_ClearSpan(j)
                    Dim num As Integer = 0 'so thanh gia cuong above(cua a2;l1)
                    If .C_Distr_Type = 1 Then '#trr Bo Dai a2,l2,l1
                        ' Distribution 1 spreads stirrups at the single spacing D_A1 over the
                        ' whole clear span. 100 comes off the length before anything else.
                        A1 -= 100
                        'stirrup_typical
                        If Support_List(j - 1).A_Type = 5 And Support_List(j - 1).D_Has_Stirrup_Typical = True Then
                            A1 -= (Support_List(j - 1).E_Stirrup_Typical_Num - 1) * 50 + Stirrup_List(j).D_A1
                            num += Support_List(j - 1).E_Stirrup_Typical_Num
                        End If
                        If Support_List(j).A_Type = 5 And Support_List(j).D_Has_Stirrup_Typical = True Then
                            A1 -= (Support_List(j).E_Stirrup_Typical_Num - 1) * 50 + Stirrup_List(j).D_A1
                            num += Support_List(j).E_Stirrup_Typical_Num
                        End If
                        For k = 1 To Span_List(j).D_SubPoint_Num
                            With SubPoint_List(j, k)
                                ' Each sub point removes its section width from the run. With
                                ' typical bars it also removes 100 per bar (2 * 50) and one
                                ' spacing; without them it removes 100 but gives one spacing back.
                                If .D_Has_Typical = True Then
                                    A1 = A1 - .C_Section.A_B - 2 * .F_Bar_Num * 50 - Stirrup_List(j).D_A1 '!?
                                Else
                                    A1 = A1 - .C_Section.A_B - 100 + Stirrup_List(j).D_A1
                                End If
                            End With
                        Next
                        ' Example: a clear span of 6000 at spacing 150 with no typical supports or
                        ' sub points gives A1 = 5900. Then 5900 / 150 = 39.33 rounds to 39, and
                        ' adding 1 for the n + 1 stirrups bounding n gaps gives 40. Math.Round
                        ' rounds halves to even, unlike the Int used in the other branch.
                        num = num + Math.Round(A1 / .D_A1) + 1
                    Else ''#trr Bo Dai a,l1,l2
                        ' The other distribution splits the span into two end zones of length L1
                        ' at spacing D_A1 and a middle zone at spacing E_A2. L21 and L12 are the
                        ' span ends, taken from XR_Node of the left node and XL_Node of the right
                        ' node.
                        Dim L21 As Decimal = XR_Node(j - 1)
                        Dim L12 As Decimal = XL_Node(j)
                        ' The end zone starts at a quarter of the clear span via Round_50. For
                        ' example, 6000 / 4 = 1500 gives L11T = 30 steps of 50.
                        Dim L1 As Integer = Round_50(A1 / 4)
                        Dim L11T As Integer = L1 / 50
                        Dim L12T As Integer = 0
                        ' DivRem leaves the remainder of L11T / 2 in L12T. An even step count
                        ' drops L1 by 50, so 1500 becomes 1450. An odd count keeps L1, unless a
                        ' span end has top E_k above zero while the middle node has none; then L1
                        ' drops by 100, so 1450 becomes 1350.
                        Dim L11 As Integer = DivRem(L11T, 2, L12T)
                        If L12T = 0 Then
                            L1 = L1 - 50
                        Else
                            If (Rebar_List(j).A_SNode.A_Top.E_k > 0 Or Rebar_List(j).C_ENode.A_Top.E_k > 0) And Rebar_List(j).B_MNode.A_Top.E_k = 0 Then
                                L1 = L1 - 100
                            End If
                        End If
                        ' XL1 and XL2 are the inner edges of the two end zones, and they decide
                        ' which zone each sub point falls into.
                        Dim XL1 As Decimal = L21 + L1
                        Dim XL2 As Decimal = L12 - L1
                        Dim A11 As Decimal = L1
                        ' A11, A22 and A13 are the left, middle and right zone lengths, which add
                        ' back up to A1 before any deductions.
                        Dim A22 As Decimal = A1 - 2 * L1
                        Dim A13 As Decimal = L1
                        'stirrup_typical
                        If Support_List(j - 1).A_Type = 5 And Support_List(j - 1).D_Has_Stirrup_Typical = True Then
                            A11 -= (Support_List(j - 1).E_Stirrup_Typical_Num - 1) * 50 + Stirrup_List(j).D_A1
                            num += Support_List(j - 1).E_Stirrup_Typical_Num
                        End If
                        For k = 1 To Span_List(j).D_SubPoint_Num
                            Dim X = X_Node(j - 1) + SubPoint_List(j, k).B_X
                            ' Sub points are placed by adding B_X to the left node's X. The zones
                            ' are tested as (L21, XL1], (XL1, XL2) and [XL2, L12). A point exactly
                            ' on XL1 therefore counts in the left zone, one on XL2 counts in the
                            ' right zone, and no point is counted twice.
                            If X > L21 And X <= XL1 Then
                                If SubPoint_List(j, k).D_Has_Typical = True Then
                                    A11 -= SubPoint_List(j, k).C_Section.A_B
                                    A11 = A11 - 2 * SubPoint_List(j, k).F_Bar_Num * 50 - Stirrup_List(j).D_A1 '!?
                                Else
                                    A11 = A11 - SubPoint_List(j, k).C_Section.A_B - 100 + Stirrup_List(j).D_A1
                                End If
                            End If
                        Next
                        ' Int truncates, so with A11 = 1450 and D_A1 = 100 this adds 14 + 1 = 15.
                        num = num + Int(A11 / .D_A1) + 1
                        For k = 1 To Span_List(j).D_SubPoint_Num
                            Dim X = X_Node(j - 1) + SubPoint_List(j, k).B_X
                            ' Sub points in the middle zone follow the end-zone rule but use the
                            ' middle spacing E_A2.
                            If X > XL1 And X < XL2 Then
                                If SubPoint_List(j, k).D_Has_Typical = True Then
                                    A22 -= SubPoint_List(j, k).C_Section.A_B
                                    A22 = A22 - 2 * SubPoint_List(j, k).F_Bar_Num * 50 - Stirrup_List(j).E_A2 '!?
                                Else
                                    A22 = A22 - SubPoint_List(j, k).C_Section.A_B - 100 + Stirrup_List(j).E_A2
                                End If
                            End If
                        Next
                        ' One middle spacing is removed at each side before counting. With A1 =
                        ' 6000, L1 = 1450 and E_A2 = 200, A22 = 3100 - 400 = 2700, and Int(13.5) +
                        ' 1 = 14.
                        A22 = A22 - 2 * Stirrup_List(j).E_A2
                        num = num + Int(A22 / .E_A2) + 1
                        ' The right support's typical stirrups come only out of the right end
                        ' zone.
                        If Support_List(j).A_Type = 5 And Support_List(j).D_Has_Stirrup_Typical = True Then
                            A13 -= (Support_List(j).E_Stirrup_Typical_Num - 1) * 50 + Stirrup_List(j).D_A1
                            num += Support_List(j).E_Stirrup_Typical_Num
                        End If
                        For k = 1 To Span_List(j).D_SubPoint_Num
                            Dim X = X_Node(j - 1) + SubPoint_List(j, k).B_X
                            If X >= XL2 And X < L12 Then
                                If SubPoint_List(j, k).D_Has_Typical = True Then
                                    A13 -= SubPoint_List(j, k).C_Section.A_B
                                    A13 = A13 - 2 * SubPoint_List(j, k).F_Bar_Num * 50 - Stirrup_List(j).D_A1 '!?
                                Else
                                    A13 = A13 - SubPoint_List(j, k).C_Section.A_B - 100 + Stirrup_List(j).D_A1
                                End If
                            End If
                        Next
                        ' The right zone mirrors the left, so the running example totals 15 + 14 +
                        ' 15 = 44.
                        num = num + Int(A13 / .D_A1) + 1

                    End If
                    ' In both distributions, each sub point with typical bars adds 2 stirrups per
                    ' bar on top of the zone counts.
                    For k = 1 To Span_List(j).D_SubPoint_Num
                        If SubPoint_List(j, k).D_Has_Typical Then
                            num = num + 2 * SubPoint_List(j, k).F_Bar_Num
                        End If
                    Next
                    '-------------------------
                    If .F_Type_ID = 1 Then num = 2 * num
                    ' The main stirrup row uses code 13, legs from G_Shape and M_M from Get_M for
                    ' its diameter. Spans sharing a label add their counts together.
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .C_Type = 13
                            .D_Fi = Stirrup_List(j).B_Fi
                            .F_L1 = Stirrup_List(j).G_Shape.I_L1
                            .G_L2 = Stirrup_List(j).G_Shape.J_L2
                            .M_M = Get_M(.D_Fi)
                            .E_SL += num
                        End With
                    End If
                    ' The sub stirrup has its own label, so it may fill a different row. If it
                    ' fills the same row, its fields replace the main stirrup's, except for the
                    ' summed count.
                    If Stirrup_List(j).H_Sub_Label = i Then
                        Select Case Stirrup_List(j).F_Type_ID
                            Case 2 'Set or Sizzag
                                With molThongKe.TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = CStr(i)
                                    .C_Type = 13
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .F_L1 = Stirrup_List(j).I_Sub_Shape.I_L1
                                    .G_L2 = Stirrup_List(j).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    ' Sub stirrups are counted at SYS_STIRRUP_SUB_A over the full
                                    ' clear span; for example, 6000 at 300 gives 20 + 1 = 21. Type
                                    ' 3 differs from type 2 only in writing code 12 instead of 13.
                                    .E_SL += Int(X_ClearSpan(j) / SYS_STIRRUP_SUB_A) + 1
                                End With
                            Case 3
                                With molThongKe.TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = CStr(i)
                                    .C_Type = 12
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .F_L1 = Stirrup_List(j).I_Sub_Shape.I_L1
                                    .G_L2 = Stirrup_List(j).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    .E_SL += Int(X_ClearSpan(j) / SYS_STIRRUP_SUB_A) + 1
                                End With
                            Case 4 'Bo dai
                                With molThongKe.TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = CStr(i)
                                    .C_Type = 3
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .G_L2 = Stirrup_List(j).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    ' Type 4 uses code 3 and sets no F_L1. Its count is doubled
                                    ' unless the span's E_BarCapacity_ID is 4.
                                    If Span_List(j).E_BarCapacity_ID = 4 Then
                                        .E_SL += Int(X_ClearSpan(j) / SYS_STIRRUP_SUB_A) + 1
                                    Else
                                        .E_SL += 2 * (Int(X_ClearSpan(j) / SYS_STIRRUP_SUB_A) + 1)
                                    End If
                                End With
                        End Select
                    End If
                End With
            Next
            For j = 1 To Hungbar_Num
                With Hungbar_List(j)
                    If .A_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .C_Type = 27
                            .D_Fi = Hungbar_List(j).B_Fi
                            .E_SL += Hungbar_List(j).C_Quantity
                            .F_L1 = SYS_Hungbar_Leg
                            ' Hung bars use code 27 with the fixed leg SYS_Hungbar_Leg. G_L2 adds
                            ' 2 * SYS_Bar_Ao1 and removes 2 * SYS_Bar_Ao from J_L2, scales the
                            ' result by 1.41 and rounds it with Round_10. H_L3 applies the reverse
                            ' cover adjustment to I_L1.
                            .G_L2 = Round_10(((Hungbar_List(j).F_Shape.J_L2 + 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao) * 1.41))
                            .H_L3 = Hungbar_List(j).F_Shape.I_L1 - 2 * SYS_Bar_Ao1 + 2 * SYS_Bar_Ao
                        End With
                    End If
                End With
            Next
            For j = 1 To Bar_Typical_Mid_Num
                With Bar_Typical_Mid_List(j)
                    ' Typical middle bars are matched on A_Bar_Label and counted as two per layer.
                    If .A_Bar_Label = i Then
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .C_Type = 1
                            .D_Fi = SYS_Bar_Typical_Mid_Fi
                            .E_SL += Bar_Typical_Mid_List(j).C_Layer_Quantity * 2
                            .G_L2 = Bar_Typical_Mid_List(j).F_Shape.H_Xt2 - Bar_Typical_Mid_List(j).F_Shape.G_Xt1
                        End With
                    End If
                End With
            Next
            For j = 1 To Bar_Typical_Mid_Num
                With Bar_Typical_Mid_List(j)
                    ' The ties of the same entries are matched on the separate B_Stirrup_Label, so
                    ' bars and ties fill different rows when the two labels differ.
                    If .B_Stirrup_Label = i Then
                        Dim A As Integer = 0
                        With molThongKe.TK_List(TK_Num)
                            .A_Symbol = 2 '!
                            .B_Name = CStr(i)
                            .C_Type = 3
                            .D_Fi = SYS_Bar_Typical_Mid_Stirrup_Fi '!
                            .G_L2 = Bar_Typical_Mid_List(j).F_Shape.J_L2
                            .M_M = Molthongke.Get_M(SYS_Bar_Typical_Mid_Stirrup_Fi)
                            ' Ties run over spans D_SNode + 1 to E_ENode. Each span gives its
                            ' length over the tie spacing, rounded, times the layer count. For
                            ' example, spans of 3000 and 4500 at 300 with 2 layers give 10 * 2 +
                            ' 15 * 2 = 50.
                            For k = Bar_Typical_Mid_List(j).D_SNode + 1 To Bar_Typical_Mid_List(j).E_ENode
                                A = A + Math.Round(Span_List(k).A_Lenght / SYS_Bar_Typical_Mid_Stirrup_A) * Bar_Typical_Mid_List(j).C_Layer_Quantity
                            Next
                            .E_SL += A
                        End With
                    End If
                End With
            Next
            '*****************************BAR_corner_ONLY_for CONKE
            If SYS_CONKE_ENABLE = True Then

                Dim temp_C_L2 As Integer
                Dim temp_D_Type As Integer
                ' Diameters up to 8 use code 3 with their Get_M value, and larger ones use code 1
                ' with M_M 0. All twelve position checks below share these two values.
                temp_C_L2 = If(SYS_CONKE_Fi <= 8, 3, 1)
                temp_D_Type = If(SYS_CONKE_Fi <= 8, Get_M(SYS_CONKE_Fi), 0)

                For j = 1 To Span_Num
                    With CONKE_List(j)
                        ' Each span's CONKE entry has start, middle and end nodes, each with top,
                        ' second top, bottom and second bottom positions. Every position whose
                        ' status is on and whose label is i adds its own count. All of them write
                        ' the section width less two covers as G_L2.
                        If .A_SNode.A_Top.B_Status = True And .A_SNode.A_Top.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' Top end positions cover a quarter of the clear span at
                                ' SYS_CONKE_A1. With 6000 and A1 = 500, 6000 / 2000 = 3, plus 1
                                ' gives 4.
                                Dim re_A As Integer = Math.Round(A2 / (4 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .A_SNode.B_Top2.B_Status = True And .A_SNode.B_Top2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' Second top ends cover a fifth of the span: 6000 / 2500 = 2.4
                                ' rounds to 2, plus 1 gives 3.
                                Dim re_A As Integer = Math.Round(A2 / (5 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .A_SNode.C_Bottom.B_Status = True And .A_SNode.C_Bottom.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' Bottom ends cover 1 / SYS_Bar_Div_Bottom of the span. With a
                                ' divisor of 3, the example gives 6000 / 1500 + 1 = 5.
                                Dim re_A As Integer = Math.Round(A2 / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .A_SNode.D_Bottom2.B_Status = True And .A_SNode.D_Bottom2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                Dim re_A As Integer = Math.Round(A2 / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                    '----------------------------------------CONKE1MID
                        If .B_MNode.A_Top.B_Status = True And .B_MNode.A_Top.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' The middle top position covers the half left between two quarter
                                ' ends: 6000 / 1000 + 1 = 7.
                                Dim re_A As Integer = Math.Round(A2 / (2 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .B_MNode.B_Top2.B_Status = True And .B_MNode.B_Top2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' The middle covers the 3/5 left between the two 1/5 ends.
                                ' Example: 6000 * 3 / 2500 + 1 = 8.
                                Dim re_A As Integer = Math.Round(A2 * 3 / (5 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .B_MNode.C_Bottom.B_Status = True And .B_MNode.C_Bottom.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' Middle bottom positions cover what the two bottom ends leave,
                                ' (Div - 2) / Div of the span. Div = 3 gives 6000 / 1500 + 1 = 5,
                                ' while Div = 2 leaves no length and a count of just 1.
                                Dim re_A As Integer = Math.Round(A2 * (SYS_Bar_Div_Bottom - 2) / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .B_MNode.D_Bottom2.B_Status = True And .B_MNode.D_Bottom2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                Dim re_A As Integer = Math.Round(A2 * (SYS_Bar_Div_Bottom - 2) / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                    '-------------------------------------------------CONKE2
                        If .C_ENode.A_Top.B_Status = True And .C_ENode.A_Top.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                ' End node positions mirror the start node, using the same
                                ' divisors 4, 5 and SYS_Bar_Div_Bottom.
                                Dim re_A As Integer = Math.Round(A2 / (4 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .C_ENode.B_Top2.B_Status = True And .C_ENode.B_Top2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                Dim re_A As Integer = Math.Round(A2 / (5 * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .C_ENode.C_Bottom.B_Status = True And .C_ENode.C_Bottom.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                Dim re_A As Integer = Math.Round(A2 / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                        If .C_ENode.D_Bottom2.B_Status = True And .C_ENode.D_Bottom2.A_Label = i Then
                            With molThongKe.TK_List(TK_Num)
                                .A_Symbol = 2
                                .B_Name = i
                                .C_Type = temp_C_L2
                                .M_M = temp_D_Type
                                .D_Fi = SYS_CONKE_Fi
                                .G_L2 = Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao
                                'stirrup everage befor
                                Dim A2 As Decimal = X_ClearSpan(j)
                                Dim re_A As Integer = Math.Round(A2 / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                                .E_SL += re_A
                            End With
                        End If
                    End With
                Next
            End If
        Next
    End Sub

End Module
