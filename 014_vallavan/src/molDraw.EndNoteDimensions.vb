' Draws the rebar notes at the last support, the dimension chains above and below the beam
' elevation, the elevation mark with section-height dimensions at the right end, and picks the
' section-cut positions along each span. All of it reads the shared span, node, bar and stirrup
' tables and the global text and dimension sizes, and adds geometry only through
' Add_Bar_Label_by_2_Point, Add_Bar_Label_by_2_Point_2, Add_Line, Add_DimX, Add_DimY and
' Add_CosCD. Each routine offsets table coordinates by the caller's Xo and Yo, so the same origin
' must be passed to all of them for the pieces to line up.
Imports sxcad.molSYS_VAR
Imports sxcad.molFunc
Imports sxcad.molConnect
Imports sxcad.molCAD
Imports sxcad.molACAD
Imports sxcad.molDraw_ORG
Imports sxcad.molGet

Partial Module molDraw


#Region "Ve ten tat ca cac bar tren cac goi!"
    ''===============================================
    Public Sub Draw_End_Steel_Note_ENode_Top(ByVal Xo As Object, ByVal Yo As Object)
        ''Ve
        Dim A_label As Integer, B_Fi As Integer, C_Quantity As Integer
        Dim D_Xo As Decimal, D_Yo As Decimal
        Dim D_Xe As Decimal
        Dim D_A_label As Integer, D_B_Fi As Integer, D_C_Quantity As Integer

        ' The note text ends right of the last node's right face; a type 3 support pushes it 2
        ' text heights further, the same extra gap Draw_CosCD adds.
        Select Case Support_List(Span_Num).A_Type
            Case 3
                D_Xe = Xo + XR_Node(Span_Num) + 2 * SYS_D_TextH_SM
            Case Else
                D_Xe = Xo + XR_Node(Span_Num)
        End Select
        ' Example: XR_Node(Span_Num)=12000, Xo=0, text height 2.5, support type 3 gives
        ' 12000+5+2=12007.
        D_Xe = D_Xe + 0.8 * SYS_D_TextH_SM
        ' Only the first main top bar ending at the last node is noted, because the loop exits on
        ' the first match.
        For i As Integer = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(i)
                If .E_ENode = Span_Num Then
                    A_label = .A_Label
                    B_Fi = .B_Fi
                    C_Quantity = .C_Quantity

                    ' A straight bar, or a type 2 bar with no J_L2 leg, is pointed at its end
                    ' C_X2; any other shape moves the arrow point 1.5 text heights inward from
                    ' that end.
                    If .F_Shape.A_Type = 1 Then
                        D_Xo = Xo + .F_Shape.C_X2
                        D_Yo = Yo + .F_Shape.D_Y1
                    ElseIf .F_Shape.A_Type = 2 And .F_Shape.J_L2 = 0 Then
                        D_Xo = Xo + .F_Shape.C_X2
                        D_Yo = Yo + .F_Shape.D_Y1
                    Else
                        D_Xo = Xo + .F_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                        D_Yo = Yo + .F_Shape.D_Y1
                    End If
                    Exit For
                End If
            End With
        Next

        ' chk records whether an additional top bar in layer D_Loc 1 also ends at the last node,
        ' so that its label can be shown with the main bar's label.
        Dim chk As Boolean = False
        For i As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If .G_ENode = Span_Num Then
                    If .D_Loc = 1 Then
                        D_A_label = .A_Label
                        D_B_Fi = .B_Fi
                        D_C_Quantity = .C_Quantity
                        chk = True
                        Exit For

                    End If
                End If
            End With
        Next
        ' Both labels sit 1.44 text heights above the bar end and start 0.72 text heights to its
        ' right, with a leader line back to the bar end on layer LA.KHAC.
        If chk = False Then
            Add_Bar_Label_by_2_Point(D_Xo + 0.72 * SYS_D_TextH_SM, D_Xe, D_Yo + 1.44 * SYS_D_TextH_SM, A_label, B_Fi, C_Quantity, False)
            Add_Line(D_Xo + 0.72 * SYS_D_TextH_SM, D_Yo + 1.44 * SYS_D_TextH_SM, D_Xo, D_Yo, "LA.KHAC")
        Else
            Add_Bar_Label_by_2_Point_2(D_Xo + 0.72 * SYS_D_TextH_SM, D_Xe, D_Yo + 1.44 * SYS_D_TextH_SM, A_label, B_Fi, C_Quantity, D_A_label, D_B_Fi, D_C_Quantity, False)
            Add_Line(D_Xo + 0.72 * SYS_D_TextH_SM, D_Yo + 1.44 * SYS_D_TextH_SM, D_Xo, D_Yo, "LA.KHAC")
        End If

        ' The second search reuses A_label, B_Fi, C_Quantity, D_Xo and D_Yo, so the main bar's
        ' values are overwritten once a layer 2 additional bar is found.
        chk = False
        For i As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If .G_ENode = Span_Num Then
                    If .D_Loc = 2 Then
                        A_label = .A_Label
                        B_Fi = .B_Fi
                        C_Quantity = .C_Quantity

                        If .I_Shape.A_Type = 1 Then
                            D_Xo = Xo + .I_Shape.C_X2
                            D_Yo = Yo + .I_Shape.D_Y1
                        ElseIf .I_Shape.A_Type = 2 And .I_Shape.J_L2 = 0 Then
                            D_Xo = Xo + .I_Shape.C_X2
                            D_Yo = Yo + .I_Shape.D_Y1
                        Else
                            D_Xo = Xo + .I_Shape.C_X2 - 1.5 * SYS_D_TextH_SM
                            D_Yo = Yo + .I_Shape.D_Y1
                        End If
                        chk = True
                        Exit For
                    End If
                End If
            End With
        Next
        ' The layer 2 label is mirrored below its bar end, 1.44 text heights down, so it does not
        ' collide with the label above.
        If chk = True Then
            Add_Bar_Label_by_2_Point(D_Xo + 0.72 * SYS_D_TextH_SM, D_Xe, D_Yo - 1.44 * SYS_D_TextH_SM, A_label, B_Fi, C_Quantity, False)
            Add_Line(D_Xo + 0.72 * SYS_D_TextH_SM, D_Yo - 1.44 * SYS_D_TextH_SM, D_Xo, D_Yo, "LA.KHAC")
        End If
    End Sub
    ''===============================================
#End Region

#Region "Kich thuoc!"
    '==========================================
    Public Sub Draw_Top_Dim(ByVal Xo As Object, Yo As Object)
        ' Points are stored from index 1, so one span can hold at most 20 dimension points,
        ' including the two nodes.
        Dim DimPoint(20) As Decimal
        Dim Num As Integer
        For k As Integer = 1 To Span_Num
            ' Each span restarts with its two node positions as points 1 and 2.
            Num = 2
            DimPoint(1) = Xo + X_Node(k - 1)
            DimPoint(2) = Xo + X_Node(k)
            ''
            For i As Integer = 1 To Bar_Add_Top_Num
                ' An additional top bar ending at the span's left node with end type 1 adds its
                ' end x; in layer 1 with typical top bars active, the point
                ' SYS_Bar_Typical_Top_Len before that end is added too.
                If Bar_Add_Top_List(i).G_ENode = k - 1 And Bar_Add_Top_List(i).H_EType = 1 Then
                    Num += 1 : DimPoint(Num) = Xo + Bar_Add_Top_List(i).I_Shape.C_X2
                    If Bar_Typical_Top_List(k).B_Status And Bar_Add_Top_List(i).D_Loc = 1 Then
                        Num += 1
                        DimPoint(Num) = Xo + Bar_Add_Top_List(i).I_Shape.C_X2 - SYS_Bar_Typical_Top_Len
                    End If
                End If
                ' The mirror case: a bar starting at the span's right node with start type 1 adds
                ' its start x, and in layer 1 with typical bars active, the point
                ' SYS_Bar_Typical_Top_Len after it.
                If Bar_Add_Top_List(i).E_SNode = k And Bar_Add_Top_List(i).F_SType = 1 Then
                    Num += 1 : DimPoint(Num) = Xo + Bar_Add_Top_List(i).I_Shape.B_X1
                    If Bar_Typical_Top_List(k).B_Status And Bar_Add_Top_List(i).D_Loc = 1 Then
                        Num += 1 : DimPoint(Num) = Xo + Bar_Add_Top_List(i).I_Shape.B_X1 + SYS_Bar_Typical_Top_Len
                    End If
                End If
            Next i
            ''
            For i As Integer = 1 To Span_List(k).D_SubPoint_Num
                ' Sub-points are stored relative to the span's left node, so X_Node(k - 1) is
                ' added back.
                Num += 1
                DimPoint(Num) = Xo + X_Node(k - 1) + SubPoint_List(k, i).B_X
            Next
            '' 
            For i As Integer = 1 To Num - 1
                ' Exchange sort of the points into ascending x; equal points stay next to each
                ' other.
                For j As Integer = i + 1 To Num
                    If DimPoint(i) > DimPoint(j) Then
                        Trao_Doi_Gia_Tri(DimPoint(i), DimPoint(j))
                    End If
                Next
            Next
            For i As Integer = 1 To Num - 1
                ' Chain dimensions between neighbours; example: nodes at 0 and 6000 plus a bar end
                ' at 1500 give 0 to 1500 and 1500 to 6000, all at height Max_Y + SYS_DB_H1.
                Add_DimX(DimPoint(i), DimPoint(i + 1), Max_Y + SYS_DB_H1, SYS_D_DimFoot2)
            Next
        Next
    End Sub
    '==========================================
    Public Sub Draw_Stirrup_Dim(ByVal Xo As Object, Yo As Object)
        Dim D_Fi As Integer, D_Type As Integer, D_A1 As Integer, D_A2 As Integer
        ' All stirrup dimensions share one line below the lowest drawn point, Min_Y minus
        ' SYS_DB_H4.
        Dim f As Decimal = Min_Y - SYS_DB_H4
        For i As Integer = 1 To Span_Num
            D_Fi = Stirrup_List(i).B_Fi
            D_Type = Stirrup_List(i).C_Distr_Type
            D_A1 = Stirrup_List(i).D_A1
            D_A2 = Stirrup_List(i).E_A2

            Dim D_Xo1 As Object = Xo + XR_Node(i - 1)
            Dim D_Xo3 As Object = Xo + XL_Node(i)

            ' End-zone length is 50 plus a quarter of the clear span less 100, rounded to whole
            ' stirrup spacings; example: clear span 5000, spacing 100: 4900/4/100=12.25 rounds to
            ' 12, giving 1250.
            Dim D_xo2 As Integer = 50 + Math.Round((X_ClearSpan(i) - 100) / (4) / (D_A1)) * D_A1
            Dim D_Xo2L As Object = D_Xo1 + D_xo2
            Dim D_Xo2R As Object = D_Xo3 - D_xo2

            ' Distribution type 1 is dimensioned as one run between the support faces; any other
            ' type is split into two end zones and a middle zone.
            If Stirrup_List(i).C_Distr_Type = 1 Then
                Add_DimX(D_Xo1, D_Xo3, f, -SYS_D_DimFoot1)
            Else
                Add_DimX(D_Xo1, D_Xo2L, f, -SYS_D_DimFoot1)
                Add_DimX(D_Xo2L, D_Xo2R, f, -SYS_D_DimFoot1)
                Add_DimX(D_Xo2R, D_Xo3, f, -SYS_D_DimFoot1)
            End If

        Next
    End Sub
    '=============================================
    Public Sub Draw_CosCD(ByVal Xo As Decimal, Yo As Decimal)
        Dim D_Xo As Decimal
        D_Xo = Xo + XR_Node(Span_Num)

        If Support_List(Span_Num).A_Type = 3 Then
            D_Xo = D_Xo + 2 * SYS_D_TextH_SM
        End If
        ' The mark is placed 6.4 text heights right of the support face, clear of the end bar
        ' notes.
        D_Xo = D_Xo + 6.4 * SYS_D_TextH_SM

        ' The elevation value General_Info.D_EL is written at the beam reference level Yo.
        Add_CosCD(D_Xo + 0.48 * SYS_D_TextH_SM + SYS_D_DimFoot2, Yo, General_Info.D_EL)
        ' The last span's section top is Yo shifted by D_Dy, and its bottom is B_H below that top.
        Dim D_YoTop As Decimal = Yo + Span_List(Span_Num).B_Section.D_Dy
        Dim D_YoSreach As Decimal = D_YoTop - Span_List(Span_Num).B_Section.B_H
        ' When the top matches the reference level, one dimension covers the section height.
        If D_YoTop = Yo Then
            Add_DimY(D_Xo, D_YoTop, D_YoSreach, SYS_D_DimFoot2)
        ElseIf D_YoTop < Yo Then
            Add_DimY(D_Xo, Yo, D_YoSreach, SYS_D_DimFoot2)
            Add_DimY(D_Xo, D_YoTop, D_YoSreach, SYS_D_DimFoot2)
        Else '' D_YoTop > Yo
            ' Top above Yo: the rise from Yo to the top and the section height are chained.
            Add_DimY(D_Xo, Yo, D_YoTop, SYS_D_DimFoot2)
            Add_DimY(D_Xo, D_YoTop, D_YoSreach, SYS_D_DimFoot2)
        End If
    End Sub
    '==========================================
#End Region

    ''==========================================
    Public Sub Section_Collected(ByVal Xo As Double, ByVal Yo As Double)
        ' Section_Num is zeroed before the loop, and Get_Section_Serial is then called in span
        ' order, start, middle, end.
        Section_Num = 0
        Dim Pt As Decimal
        Dim D_number As Integer
        For k As Integer = 1 To Span_Num
            ' Spans of length 1500 or more get three cuts; shorter spans get only a midspan cut.
            If Span_List(k).A_Lenght >= 1500 Then
                '''''''''''''''''''''''''''''''''
                Pt = XR_Node(k - 1) + X_ClearSpan(k) / 9
                Call Get_Section_Serial(Pt, D_number)
                Section_Label_List(k).A_SNode = D_number
                '''''''''''''''''''''''''''''''''
                Pt = XR_Node(k - 1) + X_ClearSpan(k) / 2
                ' The middle cut of a long span is moved 5 text heights left of midspan.
                Pt = Pt - 5 * SYS_D_TextH_SM
                Call Get_Section_Serial(Pt, D_number)
                Section_Label_List(k).B_MNode = D_number
                '''''''''''''''''''''''''''''''''
                Pt = XL_Node(k) - X_ClearSpan(k) / 9
                Call Get_Section_Serial(Pt, D_number)
                Section_Label_List(k).C_ENode = D_number
            Else
                '''''''''''''''''''''''''''''''''
                Pt = XR_Node(k - 1) + X_ClearSpan(k) / 2
                Call Get_Section_Serial(Pt, D_number)
                Section_Label_List(k).B_MNode = D_number
            End If
        Next
    End Sub

End Module
