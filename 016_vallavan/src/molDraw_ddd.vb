' Draws each extra reinforcing bar in Bar_Add_Bottom_List onto a beam elevation, offset by the
' origin (Xo, Yo). For every entry the routine first branches on location (bottom, top or
' mid-span) and then on shape type (straight, one hook, two hooks). It takes a line object from
' Get_Line_With_XData_And_Key, tagged with the bar label and a key, and passes it to
' THEP_THANG_DAM, THEP_1_MOC_DAM or THEP_2_MOC_DAM. It then adds labels with leaders, sticks, free
' hook legs and horizontal dimensions. Positions come from shared module state: node coordinates,
' clear spans, Support_List, Span_List, Min_Y and the main bottom bars, and all of it must be
' filled in before the call.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_VAR

Partial Module molDraw
    ''' <summary>
    ''' Xo and Yo are the drawing origin, and every shape offset and node coordinate is shifted by
    ''' them. Entries are read 1-based up to Bar_Add_Bottom_Num, so a count of zero draws nothing.
    ''' An entry whose D_Loc matches none of the three locations draws nothing and raises no error.
    ''' </summary>
    Public Sub Draw_Bar_Add_Bottom(Xo As Double, Yo As Double)
        ' Shared flag for the node searches below. Each search resets it to False before scanning,
        ' so a hit found for an earlier end or bar never carries into the next test.
        Dim Got_It As Boolean = False
        For I = 1 To Bar_Add_Bottom_Num
            'COUUNT NUM DAM
            Dim Ltype As Bar_Add_Info = Bar_Add_Bottom_List(I)
            '*************************
            Dim BarLabel As String = Ltype.C_Quantity.ToString("00") & Ltype.B_Fi.ToString("00") & Ltype.A_Label
            '**************************
            Dim X_Start As Decimal = Xo + Ltype.I_Shape.B_X1
            Dim X_End As Decimal = Xo + Ltype.I_Shape.C_X2
            Dim Y_Start As Decimal = Yo + Ltype.I_Shape.D_Y1
            Dim Y_End As Decimal = Yo + Ltype.I_Shape.E_Y2
            Dim Y_End2 As Decimal = Yo + Ltype.I_Shape.F_Y3

            'THEP NORLAZO DAM
            Select Case Ltype.D_Loc
                ' Bottom bars: lines are keyed 22, labels sit just below or above the bar on short
                ' vertical leaders, and the dimension style depends on SYS_Dim_Add_Bottom.
                Case molSYS_TYPE.Bar_Add_Location_Enum.L_Bottom
                    Select Case Ltype.I_Shape.A_Type
                        Case 1
                            ' Straight bar: the tagged line covers the full run from X_Start to
                            ' X_End at Y_Start. Key 22 marks bottom bars, while top and mid bars
                            ' use 23. The returned object is passed as the last argument to the
                            ' drawing routine.
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 22)
                            THEP_THANG_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, "B",
                                           General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                            'XU LY RA
                            Select Case Ltype.F_SType
                                ' Start types 1 and 3 give the same result: a label below the bar
                                ' at X_Start + MD_T, joined by a vertical leader that runs from
                                ' MD_T above the bar down to the label height.
                                Case 1
                                    Add_Bar_Label(X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                ' Start type 2 labels the bar only when no main bottom bar starts
                                ' at the same node; when one does, this end gets no label. The
                                ' label then goes above the bar at Y_Start + 3·MD_T, so MD_T = 20
                                ' places it 60 above.
                                Case 2
                                    Got_It = False
                                    For J = 1 To Bar_Main_Bottom_Num
                                        Dim Main_Dam = Bar_Main_Bottom_List(J)
                                        If Ltype.E_SNode = Main_Dam.D_SNode Then
                                            Got_It = True
                                            Exit For
                                        End If
                                    Next
                                    If Not Got_It Then
                                        Add_Bar_Label(X_Start + MD_T, Y_Start + 2 * MD_T + MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                        Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start + 2 * MD_T + MD_T, LA_KHAC)
                                    End If
                                Case 3
                                    Add_Bar_Label(X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                            End Select
                            'XU LY PHAI
                            Select Case Ltype.H_EType
                                ' The end side mirrors the start side at X_End - MD_T. It matches
                                ' against the main bars' end node E_ENode instead of their start
                                ' node, and passes True as the last label argument.
                                Case 1
                                    Add_Bar_Label(X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                Case 2
                                    Got_It = False
                                    For J = 1 To Bar_Main_Bottom_Num
                                        Dim Main_Dam = Bar_Main_Bottom_List(J)
                                        If Ltype.G_ENode = Main_Dam.E_ENode Then
                                            Got_It = True
                                            Exit For
                                        End If
                                    Next
                                    If Not Got_It Then
                                        Add_Bar_Label(X_End - MD_T, Y_Start + MD_T + 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                        Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start + MD_T + 2 * MD_T, LA_KHAC)
                                    End If
                                Case 3
                                    Add_Bar_Label(X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                            End Select
                        ' One-hook bar. I_L1 = 0 selects the right-hooked form "TR", whose hook
                        ' rises to Y_End2. Any other value selects the left-hooked form "TL",
                        ' whose hook rises to Y_End.
                        Case 2
                            If Ltype.I_Shape.I_L1 = 0 Then
                                'TIET DIEN 1 MOC LIEN TUC OR (3 LOAI)
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 22)
                                ' The tagged line stops MD_T short of X_End, which leaves room for
                                ' the quarter arc. The hook height passed is Y_End2 - Y_Start.
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End2 - Y_Start, "TR",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                'XU LY TRAI
                                Select Case Ltype.F_SType
                                    Case 1
                                        Add_Bar_Label(X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                        Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                    Case 2
                                        Got_It = False
                                        For J = 1 To Bar_Main_Bottom_Num
                                            Dim Main_Dam = Bar_Main_Bottom_List(J)
                                            If Ltype.E_SNode = Main_Dam.D_SNode Then
                                                Got_It = True
                                                Exit For
                                            End If
                                        Next
                                        If Not Got_It Then
                                            Add_Bar_Label(X_Start + MD_T, Y_Start + 2 * MD_T + MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                            Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start + 2 * MD_T + MD_T, LA_KHAC)
                                        End If
                                    Case 3
                                        Add_Bar_Label(X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                        Add_Line(X_Start + MD_T, Y_Start + MD_T, X_Start + MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                End Select
                                'XU LY PHAI MAIN- PHU
                                Got_It = False
                                ' The right end ignores H_EType. Its leg, arc and label are added
                                ' only when no main bottom bar ends at the same node; otherwise
                                ' nothing is drawn at this end.
                                For J = 1 To Bar_Main_Bottom_Num
                                    Dim Main_Dam = Bar_Main_Bottom_List(J)
                                    If Ltype.G_ENode = Main_Dam.E_ENode Then
                                        Got_It = True
                                        Exit For
                                    End If
                                Next
                                If Not Got_It Then
                                    'TO MAU NET CHAM
                                    Add_Line(X_End, Y_Start + MD_T, X_End, Y_End2, LA_TC)
                                    ' Quarter arc of radius MD_T centred at (X_End - MD_T, Y_Start
                                    ' + MD_T). With angles in degrees, 270 to 360 runs from (X_End
                                    ' - MD_T, Y_Start) on the bar to (X_End, Y_Start + MD_T), the
                                    ' foot of the vertical leg. For example, MD_T = 20 joins the
                                    ' two points 20 units in from the corner.
                                    Add_Arc(X_End - MD_T, Y_Start + MD_T, MD_T, 270, 360, LA_TC)
                                    ' The label sits right of the hook tip and 2·MD_T lower, tied
                                    ' to the tip by a slanted leader.
                                    Add_Bar_Label(X_End + MD_T, Y_End2 - 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X_End, Y_End2, X_End + MD_T, Y_End2 - 2 * MD_T, LA_KHAC)
                                End If
                            Else
                                ' Left-hooked form: the tagged line starts MD_T after X_Start, and
                                ' the hook height passed is Y_End - Y_Start. The straight right
                                ' end then uses the same end-type handling as the straight bar.
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 22)
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, "TL",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                'LL
                                'XU LY TRAI
                                Got_It = False
                                ' The hooked left end ignores F_SType. Its leg, arc and slanted
                                ' label depend only on whether a main bottom bar starts at this
                                ' node, mirroring the right hook of the other form.
                                For J = 1 To Bar_Main_Bottom_Num
                                    Dim Main_Dam = Bar_Main_Bottom_List(J)
                                    If Ltype.E_SNode = Main_Dam.D_SNode Then
                                        Got_It = True
                                        Exit For
                                    End If
                                Next
                                If Not Got_It Then
                                    'TO MAU NET CHAM
                                    Add_Line(X_Start, Y_Start + MD_T, X_Start, Y_End, LA_TC)
                                    ' Arc centred at (X_Start + MD_T, Y_Start + MD_T), running
                                    ' from 180 to 270 degrees. It joins the vertical leg at
                                    ' X_Start to the bar's run at X_Start + MD_T.
                                    Add_Arc(X_Start + MD_T, Y_Start + MD_T, MD_T, 180, 270, LA_TC)
                                    Add_Bar_Label(X_Start - MD_T, Y_End - 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X_Start, Y_End, X_Start - MD_T, Y_End - 2 * MD_T, LA_KHAC)
                                End If
                                'XU LY PHAI
                                Select Case Ltype.H_EType
                                    Case 1
                                        'cho phep cat thep
                                        Add_Bar_Label(X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                        Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                    Case 2
                                        Got_It = False
                                        For J = 1 To Bar_Main_Bottom_Num
                                            Dim Main_Dam = Bar_Main_Bottom_List(J)
                                            If Ltype.G_ENode = Main_Dam.E_ENode Then
                                                Got_It = True
                                                Exit For
                                            End If
                                        Next
                                        If Not Got_It Then
                                            Add_Bar_Label(X_End - MD_T, Y_Start + MD_T + 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                            Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start + MD_T + 2 * MD_T, LA_KHAC)
                                        End If
                                    Case 3
                                        Add_Bar_Label(X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                        Add_Line(X_End - MD_T, Y_Start + MD_T, X_End - MD_T, Y_Start - MD_T - SYS_DB_H6, LA_KHAC)
                                End Select
                            End If
                        ' Two-hook bar: the tagged line is shortened by MD_T at both ends. Each
                        ' end's extra leg, arc and label follow the main-bar node search alone,
                        ' and neither end type is checked.
                        Case 3
                            'THEP 2 MOC 
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 22)
                            ' Both hook heights are passed, left first: Y_End - Y_Start, then
                            ' Y_End2 - Y_Start.
                            THEP_2_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, Y_End2 - Y_Start, "T", LA_TC,
                                   General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                            'XU LY TRAI MAIN- PHU
                            Got_It = False
                            For J = 1 To Bar_Main_Bottom_Num
                                Dim Main_Dam = Bar_Main_Bottom_List(J)
                                If Ltype.E_SNode = Main_Dam.D_SNode Then
                                    Got_It = True
                                    Exit For
                                End If
                            Next
                            If Not Got_It Then
                                'TO MAU NET CHAM
                                Add_Line(X_Start, Y_Start + MD_T, X_Start, Y_End, LA_TC)
                                Add_Arc(X_Start + MD_T, Y_Start + MD_T, MD_T, 180, 270, LA_TC)
                                Add_Bar_Label(X_Start - MD_T, Y_End - 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                Add_Line(X_Start, Y_End, X_Start - MD_T, Y_End - 2 * MD_T, LA_KHAC)
                            End If
                            'XU LY PHAI MAIN   PHU
                            Got_It = False
                            For J = 1 To Bar_Main_Bottom_Num
                                Dim Main_Dam = Bar_Main_Bottom_List(J)
                                If Ltype.G_ENode = Main_Dam.E_ENode Then
                                    Got_It = True
                                    Exit For
                                End If
                            Next
                            If Not Got_It Then
                                'TO MAU NET CHAM
                                Add_Line(X_End, Y_Start + MD_T, X_End, Y_End2, LA_TC)
                                Add_Arc(X_End - MD_T, Y_Start + MD_T, MD_T, 270, 360, LA_TC)
                                Add_Bar_Label(X_End + MD_T, Y_End2 - 2 * MD_T, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                Add_Line(X_End, Y_End2, X_End + MD_T, Y_End2 - 2 * MD_T, LA_KHAC)
                            End If
                    End Select
                    'KICH THUOC XU LY
                    If Not SYS_Dim_Add_Bottom Then
                        ' Without the clear-dimension option, a start of type 1 on a support of
                        ' type 1, 2 or 3 gets one dimension. It runs from X_Start to X_Node - C_Dx
                        ' + A_B of that support and is placed SYS_D_TextH_SM + MD_T above the bar.
                        ' Other support types add none.
                        If Ltype.F_SType = 1 Then
                            Select Case Support_List(Ltype.E_SNode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(X_Start, Xo + X_Node(Ltype.E_SNode) - Support_List(Ltype.E_SNode).B_Section.C_Dx + Support_List(Ltype.E_SNode).B_Section.A_B, Y_Start + SYS_D_TextH_SM + MD_T, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                        ' The end dimension runs from X_End back to X_Node - C_Dx of the end
                        ' support, without adding the width A_B. It therefore measures to the
                        ' opposite side of the support from the one the start dimension uses.
                        If Ltype.H_EType = 1 Then
                            Select Case Support_List(Ltype.G_ENode).A_Type
                                Case 1, 2, 3
                                    Add_DimX(X_End, Xo + X_Node(Ltype.G_ENode) - Support_List(Ltype.G_ENode).B_Section.C_Dx, Y_Start + SYS_D_TextH_SM + MD_T, SYS_D_DimFoot2 / 2)
                            End Select
                        End If
                    Else
                        ' With the clear-dimension option, the chain sits SYS_DB_H4 below Min_Y, a
                        ' shared module value, and every segment passes the foot SYS_D_DimFoot1
                        ' negated.
                        Dim Y_Dim_Clear As Decimal = Min_Y - SYS_DB_H4
                        ' An end splits the chain only when its type is 1 and its support type is
                        ' 1, 2 or 3, the same test the single dimensions above use.
                        Dim Connect_Left_Bar = Ltype.F_SType = 1 AndAlso (Support_List(Ltype.E_SNode).A_Type = 1 OrElse Support_List(Ltype.E_SNode).A_Type = 2 OrElse Support_List(Ltype.E_SNode).A_Type = 3)
                        Dim Connect_Right_Bar = Ltype.H_EType = 1 AndAlso (Support_List(Ltype.G_ENode).A_Type = 1 OrElse Support_List(Ltype.G_ENode).A_Type = 2 OrElse Support_List(Ltype.G_ENode).A_Type = 3)
                        ' X_Left and X_Right are computed for every bar, whether or not they are
                        ' used. Support_List and X_Node must therefore hold valid entries for both
                        ' nodes.
                        Dim X_Left As Decimal = Xo + X_Node(Ltype.E_SNode) - Support_List(Ltype.E_SNode).B_Section.C_Dx + Support_List(Ltype.E_SNode).B_Section.A_B
                        Dim X_Right As Decimal = Xo + X_Node(Ltype.G_ENode) - Support_List(Ltype.G_ENode).B_Section.C_Dx

                        ' The chain has one to three segments that add up to X_End - X_Start. For
                        ' example, X_Start 0, X_Left 300, X_Right 5300 and X_End 5600, with both
                        ' ends split, give segments of 300, 5000 and 300.
                        If Connect_Left_Bar AndAlso Connect_Right_Bar Then
                            Add_DimX(X_Start, X_Left, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                            Add_DimX(X_Left, X_Right, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                            Add_DimX(X_Right, X_End, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                        ElseIf Connect_Left_Bar Then
                            Add_DimX(X_Start, X_Left, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                            Add_DimX(X_Left, X_End, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                        ElseIf Connect_Right_Bar Then
                            Add_DimX(X_Start, X_Right, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                            Add_DimX(X_Right, X_End, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                        Else
                            Add_DimX(X_Start, X_End, Y_Dim_Clear, -molSYS_VAR.SYS_D_DimFoot1)
                        End If
                    End If
                ' Top bars: lines are keyed 23, and most labels drop to the underside of the
                ' span's section on vertical leaders, with a stick placed where each leader meets
                ' the bar.
                Case molSYS_TYPE.Bar_Add_Location_Enum.L_Top
                    Select Case Ltype.I_Shape.A_Type
                        Case 1
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 23)
                            THEP_THANG_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, "B",
                                           General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                            'XU LY RA
                            Select Case Ltype.F_SType
                                Case 1, 3
                                    ' Start types 1 and 3 place the label a quarter of the clear
                                    ' span of span E_SNode + 1 past the start node's XR_Node,
                                    ' passed through Round_50, then pulled back 100. A clear span
                                    ' of 4000 gives 4000 / 4 = 1000; if Round_50 leaves that
                                    ' unchanged, X1 lies 900 right of XR_Node.
                                    Dim X1 As Decimal = Xo + XR_Node(Ltype.E_SNode) + Round_50(X_ClearSpan(Ltype.E_SNode + 1) / 4) - 100
                                    Add_Bar_Label(X1, Y_Start - 2 * MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X1, Y_Start, X1, Y_Start - 2 * MD_T - SYS_DB_H6, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                                Case 2
                                    ' Start type 2 gets a label only away from node 0, 4 text
                                    ' heights right of XR_Node. The label drops to the underside
                                    ' of span E_SNode + 1's section (D_Dy - B_H), less SYS_DB_H6.
                                    If Ltype.E_SNode > 0 Then
                                        Add_Bar_Label(Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM, Yo + (Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H) - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                        Add_Line(Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM, Y_Start, Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM, Yo + (Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H) - SYS_DB_H6, LA_KHAC)
                                        Add_Stick(Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM, Y_Start)
                                    End If
                            End Select
                            'XU LY PHAI
                            Select Case Ltype.H_EType
                                Case 1, 3
                                    ' Mirrors the start: a quarter of the clear span of span
                                    ' G_ENode, passed through Round_50, is measured left of
                                    ' XL_Node and then moved 100 back toward the end.
                                    Dim X1 As Decimal = Xo + XL_Node(Ltype.G_ENode) - Round_50(X_ClearSpan(Ltype.G_ENode) / 4) + 100
                                    Add_Bar_Label(X1, Y_Start - 2 * MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X1, Y_Start, X1, Y_Start - 2 * MD_T - SYS_DB_H6, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                                Case 2
                                    ' End type 2 gets a label only before the last node, Span_Num.
                                    ' Its label height is still taken from span E_SNode + 1, the
                                    ' same span the start side uses.
                                    If Ltype.G_ENode < Span_Num Then
                                        Add_Bar_Label(Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                        Add_Line(Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM, Y_Start, Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, LA_KHAC)
                                        Add_Stick(Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM, Y_Start)
                                    End If
                            End Select
                        Case 2

                            ' One-hook top bar. In the right-hooked form, the straight start gets
                            ' a quarter-span label and the hook tip gets a fixed-offset label,
                            ' each under its own node-or-type condition.
                            If Ltype.I_Shape.I_L1 = 0 Then
                                'TIET DIEN 1 MOC LIEN TUC OR (3 LOAI)
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 23)
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End2 - Y_Start, "TR",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                ' Or evaluates both sides. Either a start node other than 0 or a
                                ' start type of 1 is enough to draw the start label and its stick.
                                If Ltype.E_SNode > 0 Or Ltype.F_SType = 1 Then
                                    Dim X1 As Decimal = Xo + XR_Node(Ltype.E_SNode) + Round_50(X_ClearSpan(Ltype.E_SNode + 1) / 4) - 100
                                    Add_Bar_Label(X1, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X1, Y_Start, X1, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                                End If
                                If Ltype.G_ENode < Span_Num Or Ltype.H_EType = 1 Then
                                    ' Fixed offsets place the hook-tip label 50 right of X_End and
                                    ' 100 below Y_End2, joined to the tip by a slanted leader.
                                    Add_Bar_Label(X_End + 50, Y_End2 - 100, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X_End, Y_End2, X_End + 50, Y_End2 - 100, LA_KHAC)
                                End If
                            Else
                                'TIET DIEN 1 MOC LIEN TUC OL (3 LOAI)
                                'LL
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 23)
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, "TL",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                ' The left-hooked form swaps the roles. The hook tip at X_Start
                                ' gets the fixed-offset label, 50 left and 100 below Y_End, and
                                ' the straight end gets the quarter-span label.
                                If Ltype.E_SNode > 0 Or Ltype.F_SType = 1 Then
                                    Add_Bar_Label(X_Start - 50, Y_End - 100, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X_Start, Y_End, X_Start - 50, Y_End - 100, LA_KHAC)
                                End If
                                If Ltype.G_ENode < Span_Num Or Ltype.H_EType = 1 Then
                                    Dim X1 As Decimal = Xo + XL_Node(Ltype.G_ENode) - Round_50(X_ClearSpan(Ltype.G_ENode) / 4) + 100
                                    Add_Bar_Label(X1, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X1, Y_Start, X1, Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                                End If
                            End If
                        ' Two-hook top bar: only the bar and its tagged line are drawn, with no
                        ' labels. The end dimensions below still apply.
                        Case 3
                            'THEP 2 MOC 
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 23)
                            THEP_2_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, Y_End2 - Y_Start, "T", LA_TC,
                                   General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                    End Select
                    'KICH THUOC XU LY
                    If Ltype.F_SType = 1 Then
                        ' Top bars always get these end dimensions, placed SYS_D_TextH_SM above
                        ' the bar, whatever SYS_Dim_Add_Bottom holds.
                        Select Case Support_List(Ltype.E_SNode).A_Type
                            Case 1, 2, 3
                                Add_DimX(X_Start, Xo + X_Node(Ltype.E_SNode) - Support_List(Ltype.E_SNode).B_Section.C_Dx + Support_List(Ltype.E_SNode).B_Section.A_B, Y_Start + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                        End Select
                    End If
                    If Ltype.H_EType = 1 Then
                        Select Case Support_List(Ltype.G_ENode).A_Type
                            Case 1, 2, 3
                                Add_DimX(X_End, Xo + X_Node(Ltype.G_ENode) - Support_List(Ltype.G_ENode).B_Section.C_Dx, Y_Start + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                        End Select
                    End If
                ' Mid-span bars: label spacing depends on top bars that share this bar's nodes, so
                ' those bars are located before any drawing.
                Case molSYS_TYPE.Bar_Add_Location_Enum.L_Mid
                    ' DAM PHU GIUA NHIP
                    Dim iA, iB As Integer
                    iA = 0 : iB = 0
                    ' The scan has no early exit, so iA and iB keep the last top bar matching the
                    ' start node and the end node respectively. A value of 0 means no top bar
                    ' matched.
                    For J = 1 To Bar_Add_Bottom_Num
                        Dim Ltype1 As Bar_Add_Info = Bar_Add_Bottom_List(J)
                        If Ltype1.D_Loc = molSYS_TYPE.Bar_Add_Location_Enum.L_Top Then
                            If Ltype1.E_SNode = Ltype.E_SNode Then iA = J
                            If Ltype1.G_ENode = Ltype.G_ENode Then iB = J
                        End If
                    Next
                    Select Case Ltype.I_Shape.A_Type
                        Case 1
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 23)
                            THEP_THANG_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, "B", General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                            'XU LY BEN TRAI 
                            Select Case Ltype.F_SType
                                Case 1
                                    ' A start of type 1 is labelled straight down from X_Start,
                                    ' 2·MD_T plus SYS_DB_H6 below the bar, and gets no stick.
                                    Add_Bar_Label(X_Start, Y_Start - 2 * MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X_Start, Y_Start, X_Start, Y_Start - 2 * MD_T - SYS_DB_H6, LA_KHAC)
                                Case 2, 3
                                    Dim X1 As Decimal = 0
                                    Dim Y1 As Decimal = Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                    ' The label moves from 4 to 9.44 text heights away from the
                                    ' node when a top bar shares the start node. The exception is
                                    ' node 0 where that top bar's start type is not 3. For
                                    ' example, SYS_D_TextH_SM = 2.5 gives 10 or 23.6.
                                    If iA = 0 Or (Ltype.E_SNode = 0 And Bar_Add_Bottom_List(iA).F_SType <> 3) Then
                                        X1 = Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM
                                    Else
                                        X1 = Xo + XR_Node(Ltype.E_SNode) + 9.44 * SYS_D_TextH_SM
                                    End If
                                    Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                    Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                            End Select
                            'XU LY PHAI
                            Select Case Ltype.H_EType
                                Case 1
                                    Add_Bar_Label(X_End, Y_Start - 2 * MD_T - SYS_DB_H6, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X_End, Y_Start, X_End, Y_Start - 2 * MD_T - SYS_DB_H6, LA_KHAC)
                                Case 2, 3
                                    Dim X1 As Decimal = 0
                                    Dim Y1 As Decimal = Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                    ' The same spacing rule applies at the end, tested against the
                                    ' top bar that ends at this node and against the last node,
                                    ' Span_Num.
                                    If iB = 0 Or (Ltype.G_ENode = Span_Num And Bar_Add_Bottom_List(iB).H_EType <> 3) Then
                                        X1 = Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM
                                    Else
                                        X1 = Xo + XL_Node(Ltype.G_ENode) - 9.44 * SYS_D_TextH_SM
                                    End If
                                    Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                    Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                    Add_Stick(X1, Y_Start)
                            End Select
                        ' One-hook mid bar: both ends always get a label and leader at the
                        ' section's underside, whatever the end types.
                        Case 2
                            If Ltype.I_Shape.I_L1 = 0 Then
                                'TIET DIEN 1 MOC LIEN TUC OR (3 LOAI)
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 23)
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End2 - Y_Start, "TR",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                Dim X1 As Decimal = 0
                                Dim Y1 As Decimal = Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                ' A start of type 1 is labelled at X_Start itself, with no stick.
                                ' Other start types use the iA spacing rule and do get a stick.
                                If Ltype.F_SType = 1 Then
                                    X1 = X_Start
                                Else
                                    If iA = 0 Or (Ltype.E_SNode = 0 And Bar_Add_Bottom_List(iA).F_SType <> 3) Then
                                        X1 = Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM
                                    Else
                                        X1 = Xo + XR_Node(Ltype.E_SNode) + 9.44 * SYS_D_TextH_SM
                                    End If
                                    Add_Stick(X1, Y_Start)
                                End If
                                Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                ' The hooked right end always uses the 4-text-height offset from
                                ' XL_Node. It reuses Y1, so both labels sit at the same level.
                                X1 = Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM
                                Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                Add_Stick(X1, Y_Start)
                            Else
                                'TIET DIEN 1 MOC LIEN TUC OL (3 LOAI)
                                'LL
                                Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End, Y_Start, LA_TC, BarLabel, 23)
                                THEP_1_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, "TL",
                                       General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                                ' Left-hooked form: the start always uses the 4-text-height
                                ' offset, while the end follows the iB spacing rule.
                                Dim X1 As Decimal = Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM
                                Dim Y1 As Decimal = Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                                Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                                Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                Add_Stick(X1, Y_Start)
                                If iB = 0 Or (Ltype.G_ENode = Span_Num And Bar_Add_Bottom_List(iB).H_EType <> 3) Then
                                    X1 = Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM
                                Else
                                    X1 = Xo + XL_Node(Ltype.G_ENode) - 9.44 * SYS_D_TextH_SM
                                End If
                                Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                                Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                                Add_Stick(X1, Y_Start)
                            End If
                        ' Two-hook mid bar: both labels use the plain 4-text-height offsets,
                        ' ignoring iA, iB and both end types.
                        Case 3
                            'THEP 2 MOC 
                            Dim Rb_AutoCad = Get_Line_With_XData_And_Key(X_Start + MD_T, Y_Start, X_End - MD_T, Y_Start, LA_TC, BarLabel, 23)
                            THEP_2_MOC_DAM(0, 0, X_Start, Y_Start, X_End, Y_Start, Y_End - Y_Start, Y_End2 - Y_Start, "T", LA_TC,
                                   General_Info.A_Label.Trim, General_Info.C_Quantity, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, "MIVELIA.MBD.TCT.MB", Rb_AutoCad)
                            Dim X1 As Decimal = Xo + XR_Node(Ltype.E_SNode) + 4 * SYS_D_TextH_SM
                            Dim Y1 As Decimal = Yo + Span_List(Ltype.E_SNode + 1).B_Section.D_Dy - Span_List(Ltype.E_SNode + 1).B_Section.B_H - SYS_DB_H6
                            Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, False)
                            Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                            Add_Stick(X1, Y_Start)
                            X1 = Xo + XL_Node(Ltype.G_ENode) - 4 * SYS_D_TextH_SM
                            Add_Bar_Label(X1, Y1, Ltype.A_Label, Ltype.B_Fi, Ltype.C_Quantity, True)
                            Add_Line(X1, Y_Start, X1, Y1, LA_KHAC)
                            Add_Stick(X1, Y_Start)
                    End Select
                    'KICH THUOC XU LY
                    If Ltype.F_SType = 1 Then
                        ' Mid bars get the same end dimensions as top bars, SYS_D_TextH_SM above
                        ' the bar and unaffected by SYS_Dim_Add_Bottom.
                        Select Case Support_List(Ltype.E_SNode).A_Type
                            Case 1, 2, 3
                                Add_DimX(X_Start, Xo + X_Node(Ltype.E_SNode) - Support_List(Ltype.E_SNode).B_Section.C_Dx + Support_List(Ltype.E_SNode).B_Section.A_B, Y_Start + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                        End Select
                    End If
                    If Ltype.H_EType = 1 Then
                        Select Case Support_List(Ltype.G_ENode).A_Type
                            Case 1, 2, 3
                                Add_DimX(X_End, Xo + X_Node(Ltype.G_ENode) - Support_List(Ltype.G_ENode).B_Section.C_Dx, Y_Start + SYS_D_TextH_SM, SYS_D_DimFoot2 / 2)
                        End Select
                    End If
            End Select
        Next I

    End Sub

End Module
