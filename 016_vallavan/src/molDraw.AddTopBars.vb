' Draws the added top bars of a beam, offset by the origin (Xo, Yo). For each bar, its place on
' the beam (D_Loc) and its shape (I_Shape.A_Type) select a branch. Each branch first builds a
' tagged line with Get_Line_With_XData_And_Key and the bar's code text, and passes that result to
' the matching THEP_* routine. It then adds labels, leader lines and sticks around the bar ends.
' Placement reads shared module state: the main and typical top bar lists, node faces
' XL_Node/XR_Node, clear spans, Span_List, Span_Num and drawing sizes such as MD_T and
' SYS_D_TextH_SM, so these must be filled before the call.
Imports Autodesk.AutoCAD.DatabaseServices
Partial Module molDraw
    ' Ve cac cot thep dam
    Public Sub Draw_Bar_Add_Top(Xo As Double, Yo As Double)
        ' Ve cac cot thep mu tren
        For i = 1 To Bar_Add_Top_Num
            ' Bar_Add_Top_List is read from index 1 up to Bar_Add_Top_Num, so slot 0 is never
            ' touched; a count of zero draws nothing.
            Dim Bar As Bar_Add_Info = Bar_Add_Top_List(i)
            ' Code text stored with the line: quantity and diameter each padded to two digits,
            ' then the label. For example, quantity 3, diameter 16 and label "A1" give "0316A1". A
            ' value of 100 or more prints three digits and lengthens the code.
            Dim TEXT_Bar As String = Bar.C_Quantity.ToString("00") & Bar.B_Fi.ToString("00") & Bar.A_Label

            ' Shape offsets are relative to the origin: X1 and X2 bound the horizontal run at
            ' level Y1, while Y2 and Y3 are the levels reached by the left and right hooks. So Y1
            ' - Y2 and Y1 - Y3 are the hook depths passed below.
            Dim X1 As Decimal = Xo + Bar.I_Shape.B_X1
            Dim X2 As Decimal = Xo + Bar.I_Shape.C_X2
            Dim Y1 As Decimal = Yo + Bar.I_Shape.D_Y1
            Dim Y2 As Decimal = Yo + Bar.I_Shape.E_Y2
            Dim Y3 As Decimal = Yo + Bar.I_Shape.F_Y3

            ' D_Loc 1, 2 and 3 select the left, middle and right places, and A_Type 1, 2 and 3
            ' select straight, one-hook and two-hook shapes. Any other value of either draws
            ' nothing for this bar.
            Select Case Bar.D_Loc
                Case 1    'Mu tren trai
                    Select Case Bar.I_Shape.A_Type
                        Case 1    'Thang
                            ' Left-place bars tag their line with key 12, while middle and right
                            ' ones use 13. A straight line spans the full X1 to X2, whereas hooked
                            ' shapes stop MD_T short at each hooked end.
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2, Y1, LA_TC, TEXT_Bar, 12)
                            THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)
                            ' The start label is skipped only when F_SType is 2 and some main top
                            ' bar starts at the same node (D_SNode). With any other F_SType the
                            ' flag can never be set, so the label is always drawn. For example,
                            ' E_SNode 2 and F_SType 2 with a main bar whose D_SNode is 2 gives no
                            ' label.
                            Dim Is_Draw_L1 As Boolean = False
                            For j = 1 To Bar_Main_Top_Num
                                Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                If Bar.E_SNode = cot_thep_chinh.D_SNode And Bar.F_SType = 2 Then
                                    Is_Draw_L1 = True
                                    Exit For
                                End If
                            Next

                            If Not Is_Draw_L1 Then
                                ' F_SType 1 puts the label above the bar, with a leader rising
                                ' from MD_T below the line to MD_T + SYS_DB_H5 above it. Otherwise
                                ' the label goes below, 2.4 small text heights past MD_T.
                                If Bar.F_SType = 1 Then
                                    Add_Bar_Label(X1 + MD_T, Y1 + MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1 + MD_T, Y1 - MD_T, X1 + MD_T, Y1 + MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    Add_Bar_Label(X1 + MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1 + MD_T, Y1 - MD_T, X1 + MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, LA_KHAC)
                                End If
                            End If

                            ' The flag is reset so that a match at the start cannot suppress the
                            ' end label. The end test compares G_ENode with each main bar's
                            ' E_ENode under the same rule, using H_EType.
                            Is_Draw_L1 = False
                            For j = 1 To Bar_Main_Top_Num
                                Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                If Bar.G_ENode = cot_thep_chinh.E_ENode And Bar.H_EType = 2 Then
                                    Is_Draw_L1 = True
                                    Exit For
                                End If
                            Next

                            If Not Is_Draw_L1 Then
                                If Bar.H_EType = 1 Then
                                    Add_Bar_Label(X2 - MD_T, Y1 + MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2 - MD_T, Y1 - MD_T, X2 - MD_T, Y1 + MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    Add_Bar_Label(X2 - MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2 - MD_T, Y1 - MD_T, X2 - MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, LA_KHAC)
                                End If
                            End If
                        Case 2    'Mu 1 doan
                            ' I_L1 of 0 puts the hook at the right end ("BR", depth Y1 - Y3); any
                            ' other value puts it at the left ("BL", depth Y1 - Y2). The tagged
                            ' line stops MD_T before the hooked end.
                            If Bar.I_Shape.I_L1 = 0 Then
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 12)
                                ' THEP_1_MOC_DAM still receives the full X1 to X2 span together
                                ' with the hook depth; only the tagged line is trimmed.
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y3, "BR", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                Dim Is_Draw_L1 As Boolean = False
                                For j = 1 To Bar_Main_Top_Num
                                    Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                    If Bar.E_SNode = cot_thep_chinh.D_SNode And Bar.F_SType = 2 Then
                                        Is_Draw_L1 = True
                                        Exit For
                                    End If
                                Next

                                If Not Is_Draw_L1 Then
                                    If Bar.F_SType = 1 Then
                                        Add_Bar_Label(X1 + MD_T, Y1 + MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                        Add_Line(X1 + MD_T, Y1 - MD_T, X1 + MD_T, Y1 + MD_T + SYS_DB_H5, LA_KHAC)
                                    Else
                                        ' Unlike the straight case, the lower label here sits only
                                        ' one small text height past MD_T.
                                        Add_Bar_Label(X1 + MD_T, Y1 - MD_T - SYS_D_TextH_SM, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                        Add_Line(X1 + MD_T, Y1 - MD_T, X1 + MD_T, Y1 - MD_T - SYS_D_TextH_SM, LA_KHAC)
                                    End If
                                End If

                                ' This end test ignores H_EType: any main top bar ending at the
                                ' same node suppresses the whole right-hook drawing below, not
                                ' just its label.
                                Is_Draw_L1 = False
                                For j = 1 To Bar_Main_Top_Num
                                    Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                    If Bar.G_ENode = cot_thep_chinh.E_ENode Then
                                        Is_Draw_L1 = True
                                        Exit For
                                    End If
                                Next

                                If Not Is_Draw_L1 Then
                                    ' The vertical leg runs from MD_T below the line down to Y3.
                                    ' The arc has radius MD_T and is centred MD_T left of and
                                    ' below the corner, so it joins the line's end at X2 - MD_T to
                                    ' the leg's top at Y1 - MD_T. The label sits up and right of
                                    ' the hook foot, with a slanted leader from (X2, Y3).
                                    Add_Line(X2, Y1 - MD_T, X2, Y3, LA_TC)
                                    Add_Arc(X2 - MD_T, Y1 - MD_T, MD_T, 0, 90, LA_TC)
                                    Add_Bar_Label(X2 + MD_T, Y3 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2, Y3, X2 + MD_T, Y3 + 2 * MD_T, LA_KHAC)
                                End If
                            Else
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2, Y1, LA_TC, TEXT_Bar, 12)
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, "BL", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                Dim Is_Draw_L1 As Boolean = False
                                For j = 1 To Bar_Main_Top_Num
                                    Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                    If Bar.E_SNode = cot_thep_chinh.D_SNode And Bar.F_SType = 2 Then
                                        Is_Draw_L1 = True
                                        Exit For
                                    End If
                                Next

                                If Not Is_Draw_L1 Then
                                    ' Mirrors the right hook: the leg at X1 drops to Y2, the arc
                                    ' is centred MD_T right of and below the corner, and the label
                                    ' sits up and left of the foot. Because the start check
                                    ' requires F_SType 2, any other start type always gets this
                                    ' left hook drawn.
                                    Add_Line(X1, Y1 - MD_T, X1, Y2, LA_TC)
                                    Add_Arc(X1 + MD_T, Y1 - MD_T, MD_T, 90, 180, LA_TC)
                                    Add_Bar_Label(X1 - MD_T, Y2 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1, Y2, X1 - MD_T, Y2 + 2 * MD_T, LA_KHAC)
                                End If

                                Is_Draw_L1 = False
                                For j = 1 To Bar_Main_Top_Num
                                    Dim cot_thep_chinh As Bar_Main_Info = Bar_Main_Top_List(j)
                                    If Bar.G_ENode = cot_thep_chinh.E_ENode And Bar.H_EType = 2 Then
                                        Is_Draw_L1 = True
                                        Exit For
                                    End If
                                Next

                                If Not Is_Draw_L1 Then
                                    If Bar.H_EType = 1 Then
                                        Add_Bar_Label(X2 - MD_T, Y1 + MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                        Add_Line(X2 - MD_T, Y1 - MD_T, X2 - MD_T, Y1 + MD_T + SYS_DB_H5, LA_KHAC)
                                    Else
                                        Add_Bar_Label(X2 - MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                        Add_Line(X2 - MD_T, Y1 - MD_T, X2 - MD_T, Y1 - MD_T - 2.4 * SYS_D_TextH_SM, LA_KHAC)
                                    End If
                                End If
                            End If
                        Case 3    ' Moc hai doan
                            ' Both ends are hooked, so the line is trimmed by MD_T on each side.
                            ' In the left place no labels follow THEP_2_MOC_DAM.
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 12)
                            THEP_2_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, Y1 - Y3, "B", LA_TC, General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)
                    End Select
                Case 2    'Mu tren giua
                    Select Case Bar.I_Shape.A_Type
                        Case 1    'Thang
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2, Y1, LA_TC, TEXT_Bar, 13)
                            THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                            'Ve ngam mu neo vao cot T ben trai
                            Dim Text_Length As Decimal = 0
                            ' A start label is drawn only when E_SNode > 0, since E_SNode then
                            ' indexes Bar_Typical_Top_List, XL_Node and X_ClearSpan.
                            If Bar.E_SNode > 0 Then
                                If Bar.F_SType = 1 Then
                                    If Bar_Typical_Top_List(Bar.E_SNode).B_Status Then
                                        ' BL_NEO1 starts at the start node's left face XL_Node. It
                                        ' steps back by Round_50 of a third of span E_SNode's
                                        ' clear span, then forward by SYS_Bar_Typical_Top_Len plus
                                        ' 5.2 small text heights. For example, Xo 0, XL_Node 6000,
                                        ' Round_50 giving 1800, length 1000 and text height 2.5
                                        ' give 6000 - 1800 + 1000 + 13 = 5213, and with X1 at
                                        ' 5000, Text_Length is 213.
                                        Dim BL_NEO1 As Decimal = Xo + XL_Node(Bar.E_SNode) - Round_50(X_ClearSpan(Bar.E_SNode) / 3) + SYS_Bar_Typical_Top_Len + 5.2 * SYS_D_TextH_SM
                                        If BL_NEO1 > X1 Then
                                            Text_Length = BL_NEO1 - X1
                                            ' The label, leader and stick shift right to BL_NEO1.
                                            ' If BL_NEO1 is at or left of X1, Text_Length stays 0
                                            ' and they sit at X1.
                                            Add_Stick(X1 + Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X1 + Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X1 + Text_Length, Y1, X1 + Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    ' Other start types put the label below and left of the start,
                                    ' with a short slanted leader from (X1, Y1).
                                    Add_Bar_Label(X1 - MD_T, Y1 - 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1, Y1, X1 - MD_T, Y1 - 2 * MD_T, LA_KHAC)
                                End If
                            End If

                            ' Reset so the start offset is not carried into the end label.
                            Text_Length = 0
                            ' G_ENode + 1 is used as an index below, and this guard keeps it at
                            ' most Span_Num; a bar ending at node Span_Num gets no end label.
                            If Bar.G_ENode < Span_Num Then
                                If Bar.H_EType = 1 Then
                                    If Bar_Typical_Top_List(Bar.G_ENode + 1).B_Status Then
                                        ' Mirrors BL_NEO1: it starts at the end node's right face
                                        ' XR_Node, steps forward by Round_50 of a third of span
                                        ' G_ENode + 1, then back by the typical length and the 5.2
                                        ' text-height allowance. If the result falls left of X2,
                                        ' the label and stick move left to it.
                                        Dim BL_NEO2 As Decimal = Xo + XR_Node(Bar.G_ENode) + Round_50(X_ClearSpan(Bar.G_ENode + 1) / 3) - SYS_Bar_Typical_Top_Len - 5.2 * SYS_D_TextH_SM
                                        If BL_NEO2 < X2 Then
                                            Text_Length = X2 - BL_NEO2
                                            Add_Stick(X2 - Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X2 - Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X2 - Text_Length, Y1, X2 - Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    Add_Bar_Label(X2 + MD_T, Y1 - 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2, Y1, X2 + MD_T, Y1 - 2 * MD_T, LA_KHAC)
                                End If
                            End If
                        Case 2    'Mu 1 doan
                            ' Shared by both hook branches. Each branch sets it for one unhooked
                            ' end only, so no reset is needed between ends.
                            Dim Text_Length As Decimal = 0
                            If Bar.I_Shape.I_L1 = 0 Then
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 13)
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y3, "BR", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                'Ve ngam mu neo vao cot T ben trai
                                If Bar.E_SNode > 0 Then
                                    ' Here the typical-bar shift is applied without checking
                                    ' F_SType, unlike the straight case.
                                    If Bar_Typical_Top_List(Bar.E_SNode).B_Status Then
                                        Dim BL_NEO1 As Decimal = Xo + XL_Node(Bar.E_SNode) - Round_50(X_ClearSpan(Bar.E_SNode) / 3) + SYS_Bar_Typical_Top_Len + 5.2 * SYS_D_TextH_SM
                                        If BL_NEO1 > X1 Then
                                            Text_Length = BL_NEO1 - X1
                                            Add_Stick(X1 + Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X1 + Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X1 + Text_Length, Y1, X1 + Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, LA_KHAC)
                                End If

                                If Bar.G_ENode < Span_Num Then
                                    ' The hooked right end is labelled at its foot, at (X2 + MD_T,
                                    ' Y3 + 2 MD_T), rather than on the horizontal run.
                                    Add_Bar_Label(X2 + MD_T, Y3 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2, Y3, X2 + MD_T, Y3 + 2 * MD_T, LA_KHAC)
                                End If
                            Else
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2, Y1, LA_TC, TEXT_Bar, 13)
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, "BL", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                If Bar.E_SNode > 0 Then
                                    ' The left hook is labelled near its foot at Y2. The right end
                                    ' then gets the BL_NEO2 shift without an H_EType check.
                                    Add_Bar_Label(X1 - MD_T, Y2 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1, Y2, X1 - MD_T, Y2 + 2 * MD_T, LA_KHAC)
                                End If

                                If Bar.G_ENode < Span_Num Then
                                    If Bar_Typical_Top_List(Bar.G_ENode + 1).B_Status Then
                                        Dim BL_NEO2 As Decimal = Xo + XR_Node(Bar.G_ENode) + Round_50(X_ClearSpan(Bar.G_ENode + 1) / 3) - SYS_Bar_Typical_Top_Len - 5.2 * SYS_D_TextH_SM
                                        If BL_NEO2 < X2 Then
                                            Text_Length = X2 - BL_NEO2
                                            Add_Stick(X2 - Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X2 - Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X2 - Text_Length, Y1, X2 - Text_Length, Y1 + 2 * MD_T + SYS_DB_H5, LA_KHAC)
                                End If
                            End If
                        Case 3    '2 moc - Neo ben nao, ben do co neo
                            ' Each hook is labelled at its foot, but only when its node passes the
                            ' guard: E_SNode > 0 at the start and G_ENode < Span_Num at the end.
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 13)
                            THEP_2_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, Y1 - Y3, "B", LA_TC, General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                            If Bar.E_SNode > 0 Then
                                Add_Bar_Label(X1 - MD_T, Y2 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                Add_Line(X1, Y2, X1 - MD_T, Y2 + 2 * MD_T, LA_KHAC)
                            End If

                            If Bar.G_ENode < Span_Num Then
                                Add_Bar_Label(X2 + MD_T, Y3 + 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                Add_Line(X2, Y3, X2 + MD_T, Y3 + 2 * MD_T, LA_KHAC)
                            End If
                    End Select
                Case 3    'Mu tren phai
                    Select Case Bar.I_Shape.A_Type
                        Case 1    'Thang
                            ' Right-place straight bars follow the middle-place logic, but their
                            ' leaders rise 3 MD_T instead of 2 MD_T. Their labels therefore stand
                            ' one MD_T higher than middle-place labels.
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2, Y1, LA_TC, TEXT_Bar, 13)
                            THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                            'Ve ngam mu neo vao cot T ben trai
                            Dim Text_Length As Decimal = 0
                            If Bar.E_SNode > 0 Then
                                If Bar.F_SType = 1 Then
                                    If Bar_Typical_Top_List(Bar.E_SNode).B_Status Then
                                        Dim BL_NEO1 As Decimal = Xo + XL_Node(Bar.E_SNode) - Round_50(X_ClearSpan(Bar.E_SNode) / 3) + SYS_Bar_Typical_Top_Len + 5.2 * SYS_D_TextH_SM
                                        If BL_NEO1 > X1 Then
                                            Text_Length = BL_NEO1 - X1
                                            Add_Stick(X1 + Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X1 + Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X1 + Text_Length, Y1, X1 + Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    Add_Bar_Label(X1 - MD_T, Y1 - 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X1, Y1, X1 - MD_T, Y1 - 2 * MD_T, LA_KHAC)
                                End If
                            End If

                            Text_Length = 0
                            If Bar.G_ENode < Span_Num Then
                                If Bar.H_EType = 1 Then
                                    If Bar_Typical_Top_List(Bar.G_ENode + 1).B_Status Then
                                        Dim BL_NEO2 As Decimal = Xo + XR_Node(Bar.G_ENode) + Round_50(X_ClearSpan(Bar.G_ENode + 1) / 3) - SYS_Bar_Typical_Top_Len - 5.2 * SYS_D_TextH_SM
                                        If BL_NEO2 < X2 Then
                                            Text_Length = X2 - BL_NEO2
                                            Add_Stick(X2 - Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X2 - Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X2 - Text_Length, Y1, X2 - Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, LA_KHAC)
                                Else
                                    Add_Bar_Label(X2 + MD_T, Y1 - 2 * MD_T, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X2, Y1, X2 + MD_T, Y1 - 2 * MD_T, LA_KHAC)
                                End If
                            End If
                        Case 2    'Mu 1 doan
                            Dim Text_Length As Decimal = 0
                            If Bar.I_Shape.I_L1 = 0 Then
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 13)
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y3, "BR", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                If Bar.E_SNode > 0 Then
                                    If Bar_Typical_Top_List(Bar.E_SNode).B_Status Then
                                        Dim BL_NEO1 As Decimal = Xo + XL_Node(Bar.E_SNode) - Round_50(X_ClearSpan(Bar.E_SNode) / 3) + SYS_Bar_Typical_Top_Len + 5.2 * SYS_D_TextH_SM
                                        If BL_NEO1 > X1 Then
                                            Text_Length = BL_NEO1 - X1
                                            Add_Stick(X1 + Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X1 + Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                    Add_Line(X1 + Text_Length, Y1, X1 + Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, LA_KHAC)
                                End If

                                ' With a right hook, the end label goes on the horizontal run, 4
                                ' small text heights left of the end node's left face. The offset
                                ' becomes 8 heights when span G_ENode's section height B_H exceeds
                                ' SYS_Bar_Typical_Mid_H, so a text height of 2.5 gives offsets of
                                ' 10 or 20.
                                Dim T1_X As Decimal = Xo + XL_Node(Bar.G_ENode) - 4 * SYS_D_TextH_SM
                                Dim T1_Y As Decimal = Y1 + 3 * MD_T + SYS_DB_H5
                                If Span_List(Bar.G_ENode).B_Section.B_H > SYS_Bar_Typical_Mid_H Then
                                    T1_X = Xo + XL_Node(Bar.G_ENode) - 8 * SYS_D_TextH_SM
                                End If

                                Add_Bar_Label(T1_X, T1_Y, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                ' A vertical leader drops from the label to the run, and a stick
                                ' marks where it meets the bar.
                                Add_Line(T1_X, T1_Y, T1_X, Y1, LA_KHAC)
                                Add_Stick(T1_X, Y1)
                            Else
                                Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2, Y1, LA_TC, TEXT_Bar, 13)
                                THEP_1_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, "BL", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)

                                ' Mirrors the right-hook case for a left hook: the offset is
                                ' measured right of the start node's right face, and the height
                                ' test uses span E_SNode + 1.
                                Dim T1_X As Decimal = Xo + XR_Node(Bar.E_SNode) + 4 * SYS_D_TextH_SM
                                Dim T1_Y As Decimal = Y1 + 3 * MD_T + SYS_DB_H5
                                If Span_List(Bar.E_SNode + 1).B_Section.B_H > SYS_Bar_Typical_Mid_H Then
                                    T1_X = Xo + XR_Node(Bar.E_SNode) + 8 * SYS_D_TextH_SM
                                End If

                                Add_Bar_Label(T1_X, T1_Y, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                                Add_Line(T1_X, T1_Y, T1_X, Y1, LA_KHAC)
                                Add_Stick(T1_X, Y1)

                                ' The unhooked right end uses the same BL_NEO2 shift as the middle
                                ' place, with leaders raised to 3 MD_T.
                                If Bar.G_ENode < Span_Num Then
                                    If Bar_Typical_Top_List(Bar.G_ENode + 1).B_Status Then
                                        Dim BL_NEO2 As Decimal = Xo + XR_Node(Bar.G_ENode) + Round_50(X_ClearSpan(Bar.G_ENode + 1) / 3) - SYS_Bar_Typical_Top_Len - 5.2 * SYS_D_TextH_SM
                                        If BL_NEO2 < X2 Then
                                            Text_Length = X2 - BL_NEO2
                                            Add_Stick(X2 - Text_Length, Y1)
                                        End If
                                    End If

                                    Add_Bar_Label(X2 - Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                                    Add_Line(X2 - Text_Length, Y1, X2 - Text_Length, Y1 + 3 * MD_T + SYS_DB_H5, LA_KHAC)
                                End If
                            End If
                        Case 3    '2 moc - Neo ben nao, ben do co neo
                            Dim Obj_ResutlBuf As Object = Get_Line_With_XData_And_Key(X1 + MD_T, Y1, X2 - MD_T, Y1, LA_TC, TEXT_Bar, 13)
                            THEP_2_MOC_DAM(0, 0, X1, Y1, X2, Y1, Y1 - Y2, Y1 - Y3, "B", LA_TC, General_Info.A_Label.Trim, General_Info.C_Quantity, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, "MIVELIA.MBD.TCT.MB", Obj_ResutlBuf)
                            ' Both hooks are labelled on the run near their nodes. The start label
                            ' uses XR_Node of the start node and span E_SNode + 1; the end label
                            ' uses XL_Node of the end node and span G_ENode.
                            Dim T1_X As Decimal = Xo + XR_Node(Bar.E_SNode) + 4 * SYS_D_TextH_SM
                            Dim T1_Y As Decimal = Y1 + 3 * MD_T + SYS_DB_H5
                            If Span_List(Bar.E_SNode + 1).B_Section.B_H > SYS_Bar_Typical_Mid_H Then
                                T1_X = Xo + XR_Node(Bar.E_SNode) + 8 * SYS_D_TextH_SM
                            End If
                            Add_Bar_Label(T1_X, T1_Y, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, False)
                            Add_Line(T1_X, T1_Y, T1_X, Y1, LA_KHAC)
                            Add_Stick(T1_X, Y1)

                            ' T1_X is recomputed for the end side, while T1_Y is reused from the
                            ' start label so both labels share one row.
                            T1_X = Xo + XL_Node(Bar.G_ENode) - 4 * SYS_D_TextH_SM
                            If Span_List(Bar.G_ENode).B_Section.B_H > SYS_Bar_Typical_Mid_H Then
                                T1_X = Xo + XL_Node(Bar.G_ENode) - 8 * SYS_D_TextH_SM
                            End If
                            Add_Bar_Label(T1_X, T1_Y, Bar.A_Label, Bar.B_Fi, Bar.C_Quantity, True)
                            Add_Line(T1_X, T1_Y, T1_X, Y1, LA_KHAC)
                            Add_Stick(T1_X, Y1)
                    End Select
            End Select
        Next

    End Sub

End Module
