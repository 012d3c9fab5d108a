' Fills the beam's schedule table with one beam row and then one row per bar label; each row sums
' the count of every bar, stirrup and CONKE bar that carries that label. All input comes from
' module-level arrays and counters built elsewhere in molDraw: span, support and node geometry,
' bar collections and SYS_ settings. The only state it changes is TK_List and TK_Num. Rows are
' appended from TK_Num + 1, so the rows already in TK_List stay in place and later code reads the
' new rows through TK_Num. For each label, the collections are scanned in a fixed order. E_SL adds
' up across every match, but the shape fields (C_Type, D_Fi, F_L1, G_L2, H_L3, M_M) are
' overwritten, so the last matching collection in that order decides them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Partial Module molDraw
    ''' <summary>
    ''' Lengths are in the same units as X_ClearSpan and the 50 and 100 offsets used below. TK_List
    ''' must have room for 1 + Bar_Label_Num new entries past the current TK_Num.
    ''' </summary>
    Sub Thong_Ke_Collected(ByVal Xo As Double, ByVal Yo As Double)
        ' The beam row comes first, so bar rows start one index after it.
        TK_Num = TK_Num + 1
        With TK_List(TK_Num)
            .A_Symbol = 1                       '--Ky hieu Type
            .B_Name = General_Info.A_Label      '--Mac dam
            .E_SL = General_Info.C_Quantity     '--So luong dam
            ' A_Symbol 1 marks the beam row, while the bar rows below use 2. Here D_Fi holds the
            ' concrete volume, not a bar diameter.
            .D_Fi = Full_Beam_Concrete_Volumn() '--The tich be tong cua dam
        End With
        ' Each label from 1 to Bar_Label_Num gets exactly one row, even when no collection uses
        ' that label. In that case E_SL stays 0 and the other fields keep whatever that TK_List
        ' slot already held.
        For n = 1 To Bar_Label_Num
            TK_Num = TK_Num + 1
            ' Only the quantity is reset. The shape fields are set by whichever collection matches
            ' the label.
            TK_List(TK_Num).E_SL = 0
            ' The four plain bar collections (main and added, bottom and top) follow the same
            ' pattern. Main lists keep their shape in F_Shape and added lists keep it in I_Shape.
            For i = 1 To Bar_Main_Bottom_Num
                With Bar_Main_Bottom_List(i)
                    If .A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                       '--Kieu symbol bar
                            .B_Name = n
                            .D_Fi = Bar_Main_Bottom_List(i).B_Fi    'Duong kinh bar
                            .E_SL = .E_SL + Bar_Main_Bottom_List(i).C_Quantity  'So luong bar
                            ' The bar length G_L2 is always the horizontal extent H_Xt2 - G_Xt1.
                            ' Shape types 2 and 3 also fill the leg lengths F_L1 and H_L3. A shape
                            ' type outside 1 to 3 adds to the count but leaves the previous shape
                            ' fields unchanged.
                            Select Case Bar_Main_Bottom_List(i).F_Shape.A_Type
                                Case 1
                                    .C_Type = 1                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Bottom_List(i).F_Shape.H_Xt2 - Bar_Main_Bottom_List(i).F_Shape.G_Xt1)
                                Case 2
                                    .C_Type = 5                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Bottom_List(i).F_Shape.H_Xt2 - Bar_Main_Bottom_List(i).F_Shape.G_Xt1)
                                    ' Shape 2 has a single leg. It is taken from I_L1 when that is
                                    ' nonzero and from J_L2 otherwise. For example, I_L1 = 0 and
                                    ' J_L2 = 300 gives F_L1 = 300.
                                    If Bar_Main_Bottom_List(i).F_Shape.I_L1 = 0 Then
                                        .F_L1 = CDec(Bar_Main_Bottom_List(i).F_Shape.J_L2)
                                    Else
                                        .F_L1 = CDec(Bar_Main_Bottom_List(i).F_Shape.I_L1)
                                    End If

                                Case 3
                                    .C_Type = 8                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Bottom_List(i).F_Shape.H_Xt2 - Bar_Main_Bottom_List(i).F_Shape.G_Xt1)
                                    ' Shape 3 keeps both legs: I_L1 goes to F_L1 and J_L2 goes to
                                    ' H_L3.
                                    .F_L1 = CDec(Bar_Main_Bottom_List(i).F_Shape.I_L1)
                                    .H_L3 = CDec(Bar_Main_Bottom_List(i).F_Shape.J_L2)
                            End Select
                        End With
                    End If
                End With
            Next
            ' Added bottom bars use the same rules as main bottom bars, reading from I_Shape.
            For i = 1 To Bar_Add_Bottom_Num
                With Bar_Add_Bottom_List(i)
                    If .A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                       '--Kieu symbol bar
                            .B_Name = n
                            .D_Fi = Bar_Add_Bottom_List(i).B_Fi    'Duong kinh bar
                            .E_SL = .E_SL + Bar_Add_Bottom_List(i).C_Quantity  'So luong bar
                            Select Case Bar_Add_Bottom_List(i).I_Shape.A_Type
                                Case 1
                                    .C_Type = 1                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Bottom_List(i).I_Shape.H_Xt2 - Bar_Add_Bottom_List(i).I_Shape.G_Xt1)
                                Case 2
                                    .C_Type = 5                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Bottom_List(i).I_Shape.H_Xt2 - Bar_Add_Bottom_List(i).I_Shape.G_Xt1)
                                    ' Same leg fallback as the main bottom bars: J_L2 is used when
                                    ' I_L1 is zero.
                                    If Bar_Add_Bottom_List(i).I_Shape.I_L1 = 0 Then
                                        .F_L1 = CDec(Bar_Add_Bottom_List(i).I_Shape.J_L2)
                                    Else
                                        .F_L1 = CDec(Bar_Add_Bottom_List(i).I_Shape.I_L1)
                                    End If
                                Case 3
                                    .C_Type = 8                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Bottom_List(i).I_Shape.H_Xt2 - Bar_Add_Bottom_List(i).I_Shape.G_Xt1)
                                    .F_L1 = CDec(Bar_Add_Bottom_List(i).I_Shape.I_L1)
                                    .H_L3 = CDec(Bar_Add_Bottom_List(i).I_Shape.J_L2)
                            End Select
                        End With
                    End If
                End With
            Next
            ' Main top bars use the same rules as main bottom bars.
            For i = 1 To Bar_Main_Top_Num
                With Bar_Main_Top_List(i)
                    If .A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                       '--Kieu symbol bar
                            .B_Name = n
                            .D_Fi = Bar_Main_Top_List(i).B_Fi    'Duong kinh bar
                            .E_SL = .E_SL + Bar_Main_Top_List(i).C_Quantity  'So luong bar
                            Select Case Bar_Main_Top_List(i).F_Shape.A_Type
                                Case 1
                                    .C_Type = 1                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Top_List(i).F_Shape.H_Xt2 - Bar_Main_Top_List(i).F_Shape.G_Xt1)
                                Case 2
                                    .C_Type = 5                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Top_List(i).F_Shape.H_Xt2 - Bar_Main_Top_List(i).F_Shape.G_Xt1)
                                    If Bar_Main_Top_List(i).F_Shape.I_L1 = 0 Then
                                        .F_L1 = CDec(Bar_Main_Top_List(i).F_Shape.J_L2)
                                    Else
                                        .F_L1 = CDec(Bar_Main_Top_List(i).F_Shape.I_L1)
                                    End If
                                Case 3
                                    .C_Type = 8                 'Type bar
                                    .G_L2 = CDec(Bar_Main_Top_List(i).F_Shape.H_Xt2 - Bar_Main_Top_List(i).F_Shape.G_Xt1)
                                    .F_L1 = CDec(Bar_Main_Top_List(i).F_Shape.I_L1)
                                    .H_L3 = CDec(Bar_Main_Top_List(i).F_Shape.J_L2)
                            End Select
                        End With
                    End If
                End With
            Next
            ' Added top bars use the same rules, reading from I_Shape.
            For i = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(i)
                    If .A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                       '--Kieu symbol bar
                            .B_Name = n
                            .D_Fi = Bar_Add_Top_List(i).B_Fi    'Duong kinh bar
                            .E_SL = .E_SL + Bar_Add_Top_List(i).C_Quantity  'So luong bar
                            Select Case Bar_Add_Top_List(i).I_Shape.A_Type
                                Case 1
                                    .C_Type = 1                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Top_List(i).I_Shape.H_Xt2 - Bar_Add_Top_List(i).I_Shape.G_Xt1)
                                Case 2
                                    .C_Type = 5                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Top_List(i).I_Shape.H_Xt2 - Bar_Add_Top_List(i).I_Shape.G_Xt1)
                                    If Bar_Add_Top_List(i).I_Shape.I_L1 = 0 Then
                                        .F_L1 = CDec(Bar_Add_Top_List(i).I_Shape.J_L2)
                                    Else
                                        .F_L1 = CDec(Bar_Add_Top_List(i).I_Shape.I_L1)
                                    End If
                                Case 3
                                    .C_Type = 8                 'Type bar
                                    .G_L2 = CDec(Bar_Add_Top_List(i).I_Shape.H_Xt2 - Bar_Add_Top_List(i).I_Shape.G_Xt1)
                                    .F_L1 = CDec(Bar_Add_Top_List(i).I_Shape.I_L1)
                                    .H_L3 = CDec(Bar_Add_Top_List(i).I_Shape.J_L2)
                            End Select
                        End With
                    End If
                End With
            Next
            ' Typical top bars are stored per span, and only spans with B_Status set are counted.
            For i = 1 To Span_Num   'Khai norlazo bar typical top
                With Bar_Typical_Top_List(i)
                    If .B_Status Then
                        If .A_Label = n Then
                            With TK_List(TK_Num)
                                .A_Symbol = 2                           '--Kieu symbol bar
                                .B_Name = n
                                .C_Type = 1
                                .D_Fi = SYS_Bar_Typical_Top_Fi    'Duong kinh bar
                                ' Each active span adds two bars. The diameter comes from the
                                ' SYS_Bar_Typical_Top_Fi setting rather than from the list.
                                .E_SL = .E_SL + 2  'So luong bar
                                ' This length is assigned without CDec, unlike the other straight
                                ' bars above.
                                .G_L2 = Bar_Typical_Top_List(i).E_Shape.H_Xt2 - Bar_Typical_Top_List(i).E_Shape.G_Xt1
                            End With
                        End If
                    End If
                End With
            Next
            ' The stirrup count N_Limit is worked out for every span before the label checks. A
            ' span whose labels do not match still does this work but adds nothing.
            For i = 1 To Span_Num
                With Stirrup_List(i)
                    Dim X_Span As Decimal
                    ' The clear span is the starting length. Support typical stirrups and
                    ' sub-point widths are then subtracted from it before dividing by the spacing.
                    X_Span = X_ClearSpan(i)
                    Dim N_Limit As Integer = 0 'So luong stirrup trong vung giao thoa cua nut
                    ' Type 1 spreads stirrups at a single spacing D_A1 along the whole span. Any
                    ' other value uses three zones: dense at each end and spacing E_A2 in the
                    ' middle.
                    If .C_Distr_Type = 1 Then 'Chia doan nhu nhau tren tren tung nhip
                        ' Removes 100 from the length before spacing. The three-zone branch does
                        ' not remove this.
                        X_Span = X_Span - 100
                        ' Support_List is read at i - 1 and i, so it must have entries 0 through
                        ' Span_Num. A support of A_Type 5 that has typical stirrups adds its own
                        ' E_Stirrup_Typical_Num stirrups. It also removes their 50-spaced run plus
                        ' one D_A1 gap from the length.
                        If Support_List(i - 1).A_Type = 5 And Support_List(i - 1).D_Has_Stirrup_Typical Then
                            X_Span = X_Span - (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 - .D_A1
                            N_Limit = N_Limit + Support_List(i - 1).E_Stirrup_Typical_Num
                        End If
                        If Support_List(i).A_Type = 5 And Support_List(i).D_Has_Stirrup_Typical Then
                            X_Span = X_Span - (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 - .D_A1
                            N_Limit = N_Limit + Support_List(i).E_Stirrup_Typical_Num
                        End If
                        ' Each sub-point removes its section width. One with typical bars also
                        ' removes a 50-spaced run of 2 * F_Bar_Num stirrups and one D_A1 gap; one
                        ' without removes 100 and adds back one D_A1.
                        For j = 1 To Span_List(i).D_SubPoint_Num
                            If SubPoint_List(i, j).D_Has_Typical Then
                                X_Span = X_Span - SubPoint_List(i, j).C_Section.A_B - 2 * SubPoint_List(i, j).F_Bar_Num * 50 - .D_A1
                            Else
                                X_Span = X_Span - SubPoint_List(i, j).C_Section.A_B - 100 + .D_A1
                            End If
                        Next
                        ' Example: clear span 5000, D_A1 150, no typical supports and no
                        ' sub-points gives 4900 / 150 = 32.67, which rounds to 33, plus 1 for 34.
                        ' Math.Round rounds exact halves to the even neighbour.
                        N_Limit = N_Limit + Math.Round(X_Span / .D_A1) + 1
                    Else 'Chia doan khong nhu nhau
                        Dim Xi As Decimal
                        Dim Xj As Decimal
                        ' Xi and Xj are the span's inner edge positions at its left and right
                        ' nodes. They bound the three zones.
                        Xi = XR_Node(i - 1)
                        Xj = XL_Node(i)
                        Dim [Step] As Integer
                        ' The end-zone length Step is Round_50 applied to a quarter of the clear
                        ' span.
                        [Step] = Round_50(X_Span / 4)
                        'Kiem tra truong hop hang thep B6, step = 1 multi
                        Dim n_Step As Integer
                        Dim n_App As Integer
                        ' n_Step is Step counted in 50-unit steps. DivRem leaves its remainder
                        ' modulo 2 in n_App.
                        n_Step = [Step] / 50
                        Math.DivRem(n_Step, 2, n_App)
                        ' An even step count is cut by 50. For example, if Round_50 returns 1500,
                        ' n_Step is 30, which is even, so Step becomes 1450.
                        If n_App = 0 Then
                            [Step] = [Step] - 50
                        ElseIf (Rebar_List(i).A_SNode.A_Top.E_k > 0 Or Rebar_List(i).C_ENode.A_Top.E_k > 0) And Rebar_List(i).B_MNode.A_Top.E_k = 0 Then
                            [Step] = [Step] - 100
                        End If
                        Dim X1min As Decimal
                        Dim X1max As Decimal
                        Dim X2min As Decimal
                        Dim X2max As Decimal
                        Dim X3max As Decimal
                        '---------------------------------------------------------------------------------
                        X1min = Xi + [Step]
                        X1max = Xj - [Step]
                        X2min = [Step]
                        X2max = X_Span - 2 * [Step]
                        X3max = [Step]
                        'Xu ly doi voi xa 1
                        If Support_List(i - 1).A_Type = 5 And Support_List(i - 1).D_Has_Stirrup_Typical Then
                            X2min = X2min - (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 - .D_A1
                            N_Limit = N_Limit + Support_List(i - 1).E_Stirrup_Typical_Num
                        End If
                        '---------------------------------------------------------------------------------
                        'Doan 2
                        For j = 1 To Span_List(i).D_SubPoint_Num
                            Dim Xj1 As Decimal  'So voi le tri
                            ' Sub-point positions are relative to X_Node(i - 1), so they are
                            ' shifted to absolute positions before comparing with the zone bounds.
                            Xj1 = X_Node(i - 1) + SubPoint_List(i, j).B_X
                            ' The start zone is (Xi, X1min]. A sub-point exactly at X1min is
                            ' counted here, not in the middle zone.
                            If Xj1 > Xi And Xj1 <= X1min Then
                                If SubPoint_List(i, j).D_Has_Typical Then
                                    X2min = X2min - SubPoint_List(i, j).C_Section.A_B
                                    X2min = X2min - 2 * SubPoint_List(i, j).F_Bar_Num * 50 - .D_A1
                                Else
                                    X2min = X2min - SubPoint_List(i, j).C_Section.A_B - 100 + .D_A1
                                End If
                            End If
                        Next
                        ' Int drops the fraction, unlike Math.Round in the single-spacing branch.
                        ' If subtractions make a zone negative, Int yields a count of zero or less
                        ' and it is still added.
                        N_Limit = N_Limit + Int(X2min / .D_A1) + 1
                        'Doan 3
                        For j = 1 To Span_List(i).D_SubPoint_Num
                            Dim Xj1 As Decimal
                            Xj1 = X_Node(i - 1) + SubPoint_List(i, j).B_X
                            ' The middle zone is the open interval between X1min and X1max.
                            ' Sub-points here trade a gap of E_A2 instead of D_A1.
                            If Xj1 > X1min And Xj1 < X1max Then
                                If SubPoint_List(i, j).D_Has_Typical Then
                                    X2max = X2max - SubPoint_List(i, j).C_Section.A_B
                                    X2max = X2max - 2 * SubPoint_List(i, j).F_Bar_Num * 50 - .E_A2
                                Else
                                    X2max = X2max - SubPoint_List(i, j).C_Section.A_B - 100 + .E_A2
                                End If
                            End If
                        Next
                        ' Two E_A2 gaps are taken off before counting the middle zone at spacing
                        ' E_A2.
                        X2max = X2max - 2 * .E_A2
                        N_Limit = N_Limit + Int(X2max / .E_A2) + 1 'Doan 4
                        'Xu ly doi voi xa 2
                        If Support_List(i).A_Type = 5 And Support_List(i).D_Has_Stirrup_Typical Then
                            X3max = X3max - (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 - .D_A1
                            N_Limit = N_Limit + Support_List(i).E_Stirrup_Typical_Num
                        End If
                        'Dem so luong stirrup xuat hien trong vung diem giao nhau
                        For j = 1 To Span_List(i).D_SubPoint_Num
                            Dim Xj1 As Decimal
                            Xj1 = X_Node(i - 1) + SubPoint_List(i, j).B_X
                            ' The end zone is [X1max, Xj), so a sub-point exactly at X1max belongs
                            ' here.
                            If Xj1 >= X1max And Xj1 < Xj Then
                                If SubPoint_List(i, j).D_Has_Typical Then
                                    X3max = X3max - SubPoint_List(i, j).C_Section.A_B
                                    X3max = X3max - 2 * SubPoint_List(i, j).F_Bar_Num * 50 - .D_A1
                                Else
                                    X3max = X3max - SubPoint_List(i, j).C_Section.A_B - 100 + .D_A1
                                End If
                            End If
                        Next
                        ' The end zone is counted at the dense spacing D_A1, the same as the start
                        ' zone.
                        N_Limit = N_Limit + Int(X3max / .D_A1) + 1
                    End If
                    'Neu typical khop dau 2 nhip
                    For j = 1 To Span_List(i).D_SubPoint_Num
                        If SubPoint_List(i, j).D_Has_Typical Then N_Limit = N_Limit + 2 * SubPoint_List(i, j).F_Bar_Num
                    Next
                    ' F_Type_ID 1 doubles the whole count, including the support and sub-point
                    ' extras.
                    If .F_Type_ID = 1 Then N_Limit = 2 * N_Limit
                    ' Stirrup rows use type 13 and also set M_M from the diameter through Get_M.
                    ' Several spans may share a label, in which case their counts add up.
                    If .A_Label = n Then 'Ghi nhan tong tich leader
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 13
                            .D_Fi = Stirrup_List(i).B_Fi
                            .F_L1 = Stirrup_List(i).G_Shape.I_L1
                            .G_L2 = Stirrup_List(i).G_Shape.J_L2
                            .M_M = Get_M(.D_Fi)
                            .E_SL = .E_SL + N_Limit
                        End With
                    End If
                    ' Sub-stirrups use their own label H_Sub_Label. Only F_Type_ID 2, 3 and 4
                    ' produce them, all with diameter SYS_STIRRUP_SUB_Fi and a count based only on
                    ' the clear span.
                    If .H_Sub_Label = n Then
                        Select Case .F_Type_ID
                            Case 2
                                With TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = n
                                    .C_Type = 13
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .F_L1 = Stirrup_List(i).I_Sub_Shape.I_L1
                                    .G_L2 = Stirrup_List(i).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    ' Example: clear span 5000 and SYS_STIRRUP_SUB_A 300 give
                                    ' Int(16.67) + 1 = 17.
                                    .E_SL = .E_SL + Int(X_ClearSpan(i) / SYS_STIRRUP_SUB_A) + 1
                                End With
                            Case 3
                                With TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = n
                                    ' Type 3 is the same as type 2 except for the row type code
                                    ' 12.
                                    .C_Type = 12
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .F_L1 = Stirrup_List(i).I_Sub_Shape.I_L1
                                    .G_L2 = Stirrup_List(i).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    .E_SL = .E_SL + Int(X_ClearSpan(i) / SYS_STIRRUP_SUB_A) + 1
                                End With
                            Case 4
                                With TK_List(TK_Num)
                                    .A_Symbol = 2
                                    .B_Name = n
                                    ' Type 4 has no F_L1, so only the length G_L2 is set with row
                                    ' type code 3.
                                    .C_Type = 3
                                    .D_Fi = SYS_STIRRUP_SUB_Fi
                                    .G_L2 = Stirrup_List(i).G_Shape.J_L2
                                    .M_M = Get_M(.D_Fi)
                                    ' The count is doubled unless the span's E_BarCapacity_ID is
                                    ' 4. For example, 17 becomes 34.
                                    If Span_List(i).E_BarCapacity_ID = 4 Then
                                        .E_SL = .E_SL + Int(X_ClearSpan(i) / SYS_STIRRUP_SUB_A) + 1
                                    Else
                                        .E_SL = .E_SL + 2 * (Int(X_ClearSpan(i) / SYS_STIRRUP_SUB_A) + 1)
                                    End If
                                End With
                        End Select
                    End If
                End With
            Next
            ' Hung bars always use row type 27, with the leg length F_L1 taken from the
            ' SYS_Hungbar_Leg setting.
            For i = 1 To Hungbar_Num
                With Hungbar_List(i)
                    If .A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                       '--Kieu symbol bar
                            .B_Name = n
                            .C_Type = 27                        '--type la 27
                            .D_Fi = Hungbar_List(i).B_Fi    'Duong kinh bar
                            .E_SL = .E_SL + Hungbar_List(i).C_Quantity  'So luong bar
                            .F_L1 = SYS_Hungbar_Leg  'Leg
                            ' G_L2 adds 2 * SYS_Bar_Ao1 to the shape's J_L2 and takes off 2 *
                            ' SYS_Bar_Ao, scales by 1.41, then applies Round_10. H_L3 applies the
                            ' opposite cover adjustment to I_L1 and is not rounded.
                            .G_L2 = Round_10((Hungbar_List(i).F_Shape.J_L2 + 2 * SYS_Bar_Ao1 - 2 * SYS_Bar_Ao) * 1.41) 'Khai norlazo type 27
                            .H_L3 = Hungbar_List(i).F_Shape.I_L1 - 2 * SYS_Bar_Ao1 + 2 * SYS_Bar_Ao

                        End With
                    End If
                End With
            Next
            ' Typical mid bars match on A_Bar_Label and their ties match on B_Stirrup_Label, so
            ' one list entry can feed two different rows.
            For i = 1 To Bar_Typical_Mid_Num
                With Bar_Typical_Mid_List(i)
                    If .A_Bar_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                           '--Kieu symbol bar
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_Bar_Typical_Mid_Fi    'Duong kinh bar
                            ' Two bars per layer. For example, C_Layer_Quantity 3 adds 6.
                            .E_SL = .E_SL + Bar_Typical_Mid_List(i).C_Layer_Quantity * 2  'So luong bar
                            .G_L2 = Bar_Typical_Mid_List(i).F_Shape.H_Xt2 - Bar_Typical_Mid_List(i).F_Shape.G_Xt1
                        End With
                    End If
                End With
            Next
            For i = 1 To Bar_Typical_Mid_Num
                With Bar_Typical_Mid_List(i)
                    If .B_Stirrup_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2                           '--Kieu symbol bar
                            .B_Name = n
                            .C_Type = 3
                            .D_Fi = SYS_Bar_Typical_Mid_Stirrup_Fi    'Duong kinh bar
                            .G_L2 = Bar_Typical_Mid_List(i).F_Shape.J_L2
                            .M_M = Get_M(SYS_Bar_Typical_Mid_Stirrup_Fi)
                            Dim S_Bar As Integer = 0
                            ' Ties cover spans D_SNode + 1 through E_ENode. Each span gives its
                            ' length divided by the tie spacing, rounded, times the layer count.
                            For j = Bar_Typical_Mid_List(i).D_SNode + 1 To Bar_Typical_Mid_List(i).E_ENode
                                ' Example: span length 6000, spacing 200 and 2 layers give 30 * 2
                                ' = 60 ties for that span.
                                S_Bar = S_Bar + Math.Round(Span_List(j).A_Lenght / SYS_Bar_Typical_Mid_Stirrup_A) * Bar_Typical_Mid_List(i).C_Layer_Quantity
                            Next
                            .E_SL = .E_SL + S_Bar  'So luong bar
                        End With
                    End If
                End With
            Next
            ' CONKE bars are checked at the start, mid and end node of each span, in four
            ' positions each: top, top2, bottom and bottom2. Every match is a straight bar as long
            ' as the section width minus two covers.
            For i = 1 To Span_Num
                With CONKE_List(i)
                    If .A_SNode.A_Top.B_Status = True And .A_SNode.A_Top.A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Start top covers a quarter of the clear span. For example, clear
                            ' span 6000 and SYS_CONKE_A1 300 give 6000 / 1200 = 5, plus 1 for 6.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (4 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .A_SNode.B_Top2.B_Status = True And .A_SNode.B_Top2.A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Top2 at the start uses a fifth of the clear span.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (5 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .A_SNode.C_Bottom.B_Status = True And .A_SNode.C_Bottom.A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Bottom positions at the start use one part in SYS_Bar_Div_Bottom of
                            ' the clear span. SYS_Bar_Div_Bottom must not be zero.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .A_SNode.D_Bottom2.B_Status = True And .A_SNode.D_Bottom2.A_Label = n Then
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If

                    If .B_MNode.A_Top.B_Status = True And .B_MNode.A_Top.A_Label = n Then 'Vi tri giua nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' The mid node takes the middle half for top, so start, mid and end
                            ' shares add up to the whole span: 1/4 + 1/2 + 1/4. With 6000 and 300
                            ' this gives 6000 / 600 + 1 = 11.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (2 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .B_MNode.B_Top2.B_Status = True And .B_MNode.B_Top2.A_Label = n Then 'Vi tri giua nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Top2 at mid takes three fifths, matching the 1/5 used at each end.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan * 3 / (5 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .B_MNode.C_Bottom.B_Status = True And .B_MNode.C_Bottom.A_Label = n Then 'Vi tri giua nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Bottom at mid takes (SYS_Bar_Div_Bottom - 2) parts, leaving one part
                            ' for each end. For example, with a divisor of 4 the mid share is half
                            ' the span.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan * (SYS_Bar_Div_Bottom - 2) / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .B_MNode.D_Bottom2.B_Status = True And .B_MNode.D_Bottom2.A_Label = n Then 'Vi tri giua nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao   'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Bottom2 at mid uses the same share as bottom.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan * (SYS_Bar_Div_Bottom - 2) / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If


                    If .C_ENode.A_Top.B_Status = True And .C_ENode.A_Top.A_Label = n Then 'Vi tri cuoi nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' The end node mirrors the start node: a quarter of the span for top.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (4 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .C_ENode.B_Top2.B_Status = True And .C_ENode.B_Top2.A_Label = n Then 'Vi tri cuoi nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Top2 at the end also uses a fifth, the same as at the start.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (5 * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .C_ENode.C_Bottom.B_Status = True And .C_ENode.C_Bottom.A_Label = n Then 'Vi tri cuoi nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao  'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Bottom at the end uses one part in SYS_Bar_Div_Bottom, the same as
                            ' at the start.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If
                    If .C_ENode.D_Bottom2.B_Status = True And .C_ENode.D_Bottom2.A_Label = n Then 'Vi tri cuoi nhip
                        With TK_List(TK_Num)
                            .A_Symbol = 2
                            .B_Name = n
                            .C_Type = 1
                            .D_Fi = SYS_CONKE_Fi
                            .G_L2 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao 'Chay bi
                            Dim ClearSpan As Decimal = X_ClearSpan(i)
                            ' Bottom2 at the end is the last collection scanned, so when it
                            ' matches, its fields are the ones left in the row.
                            Dim N_CONKE As Integer = Math.Round(ClearSpan / (SYS_Bar_Div_Bottom * SYS_CONKE_A1)) + 1
                            .E_SL = .E_SL + N_CONKE
                        End With
                    End If

                End With
            Next
        Next
    End Sub
End Module
