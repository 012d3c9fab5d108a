' Draws the reinforcement of each beam span into the drawing, using module-wide span, support,
' sub-point and bar tables indexed from 1 to Span_Num. Draw_Bar_Typical_Top draws, for each span
' that has one, a top bar with hooked ends and bar-mark labels. Draw_Stirrup works out how many
' stirrups fit in each span, draws the end stirrups and a dimension line, and places the
' count/diameter/spacing labels. Both take the drawing origin (Xo, Yo) and add it to span-relative
' coordinates, so the tables must be filled before either is called.
Partial Module molDraw
    ''' <summary>
    ''' Spans whose B_Status is False are skipped entirely, so nothing is drawn for them.
    ''' </summary>
    Public Sub Draw_Bar_Typical_Top(ByVal Xo As Double, ByVal Yo As Double)
        Dim sp_num As Integer = Span_Num
        For i As Integer = 1 To sp_num
            With Bar_Typical_Top_List(i)
                If .B_Status = True Then
                    Dim x1, x2, y1 As Decimal
                    x1 = Xo + Bar_Typical_Top_List(i).E_Shape.B_X1
                    x2 = Xo + Bar_Typical_Top_List(i).E_Shape.C_X2
                    y1 = Yo + Bar_Typical_Top_List(i).E_Shape.D_Y1
                    Dim la As Integer = Bar_Typical_Top_List(i).A_Label
                    ' The label diameter comes from the global SYS_Bar_Typical_Top_Fi for every
                    ' span, while the key text built on the next line uses the span's own C_Fi.
                    Dim fi As Integer = SYS_Bar_Typical_Top_Fi
                    Dim s_info As String = .D_Quantity & .C_Fi & .A_Label
                    '------------add line
                    Add_Line(x1, y1, x1 + 0.8 * SYS_D_TextH_SM, y1 - SYS_Bar_Ao1, "LA.TC")
                    ' Each end is drawn as a short slanted hook from the bar end, down by
                    ' SYS_Bar_Ao1 and inward by 0.8 text heights, then a vertical leader up past
                    ' the bar to the label point. The right end mirrors the left with the offsets
                    ' negated.
                    Add_Line(x1 + 0.8 * SYS_D_TextH_SM, y1 - SYS_Bar_Ao1, x1 + 0.8 * SYS_D_TextH_SM, y1 + SYS_Bar_Ao1 + SYS_DB_H5, "LA.KHAC")
                    Add_Bar_Label(x1 + 0.8 * SYS_D_TextH_SM, y1 + SYS_Bar_Ao1 + SYS_DB_H5, la, fi, 2)
                    Add_Line(x2, y1, x2 - 0.8 * SYS_D_TextH_SM, y1 - SYS_Bar_Ao1, "LA.TC")
                    Add_Line(x2 - 0.8 * SYS_D_TextH_SM, y1 - SYS_Bar_Ao1, x2 - 0.8 * SYS_D_TextH_SM, y1 + SYS_Bar_Ao1 + SYS_DB_H5, "LA.KHAC")
                    ' The extra False argument is the only difference from the left-end call,
                    ' presumably mirroring the label for the right end.
                    Add_Bar_Label(x2 - 0.8 * SYS_D_TextH_SM, y1 + SYS_Bar_Ao1 + SYS_DB_H5, la, fi, 2, False)
                    ' The main horizontal bar carries s_info (quantity, diameter and label run
                    ' together) as extended data, so it can be read back later.
                    Add_Line_With_XData_And_Key(x1, y1, x2, y1, "LA.TC", s_info)
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' For each span, x11/x14 are the clear-span faces and x12/x13 split it into left end zone,
    ''' middle zone and right end zone. Distribution type 1 gives one uniform count (num_1); any
    ''' other type gives three counts, with end zones at spacing a1 and middle at a2. Counts,
    ''' diameter and spacing are then written as labels.
    ''' </summary>
    Public Sub Draw_Stirrup(ByVal Xo As Double, ByVal Yo As Double)
        Dim sp_num As Integer = Span_Num
        For i As Integer = 1 To sp_num
            With Stirrup_List(i)
                Dim fi As Integer = .B_Fi
                Dim type_distr As Integer = .C_Distr_Type
                Dim a1, a2, chan_type, num_1, num_2, num_3 As Integer
                a1 = .D_A1
                a2 = .E_A2
                ' chan_type multiplies every count: 1 normally, 2 when F_Type_ID is 1, so each
                ' stirrup position counts twice.
                chan_type = 1
                If Stirrup_List(i).F_Type_ID = 1 Then chan_type = 2
                Dim x11, x12, x13, x14 As Double 'node open mark
                ' x11 is the right face of the left node and x14 the left face of the right node,
                ' so x14 - x11 is the clear span.
                x11 = Xo + XR_Node(i - 1) 'XR_Node
                x14 = Xo + XL_Node(i)  'XL_Node
                ' End-zone length is about a quarter of (clear span - 100), rounded to a whole
                ' number of a1 spacings, plus 50. Example: clear 5000, a1 100 gives 4900/4 = 1225,
                ' 12.25 spacings, rounds to 12, so 1200 + 50 = 1250. Math.Round here rounds halves
                ' to even.
                Dim dim_open_mark As Integer = 50 + Math.Round(((X_ClearSpan(i) - 100) / 4) / a1) * a1
                x12 = x11 + dim_open_mark
                x13 = x14 - dim_open_mark

                Dim y11, y12 As Double 'node open mark
                ' y11 is the beam top (origin plus section offset D_Dy) and y12 the bottom, one
                ' section height B_H lower.
                y11 = Yo + Span_List(i).B_Section.D_Dy
                y12 = y11 - Span_List(i).B_Section.B_H
                Dim la As Integer = .A_Label
                Dim s_info1, s_info2, s_info3 As String

                '==============================================================================================================
                'bat dau ve thep dai dam ----------------------------------------------
                If Stirrup_List(i).C_Distr_Type = 1 Then
                    ' Uniform case: start from the clear span minus 50 at each end, which matches
                    ' the end stirrups drawn 50 inside each face further down.
                    Dim chieu_dai_con As Decimal = X_ClearSpan(i) - 100
                    Dim so_bar_typical As Integer = 0
                    ' A type-5 support with typical stirrups uses n of them at 50 spacing. That
                    ' removes (n-1)*50 + a1 of length and adds n stirrups to the separate count.
                    If Support_List(i - 1).A_Type = 5 And Support_List(i - 1).D_Has_Stirrup_Typical = True Then
                        chieu_dai_con -= (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 + a1
                        so_bar_typical = Support_List(i - 1).E_Stirrup_Typical_Num
                    End If
                    If Support_List(i).A_Type = 5 And Support_List(i).D_Has_Stirrup_Typical = True Then
                        chieu_dai_con -= (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 + a1
                        so_bar_typical += Support_List(i).E_Stirrup_Typical_Num
                    End If
                    ' A sub-point with typical bars removes its width plus 2*F_Bar_Num*50 + a1
                    ' (precedence gives (2*F*50) + a1) and adds 2*F_Bar_Num stirrups. One without
                    ' removes its width + 100 - a1.
                    For k As Integer = 1 To Span_List(i).D_SubPoint_Num
                        If SubPoint_List(i, k).D_Has_Typical = True Then
                            chieu_dai_con -= SubPoint_List(i, k).C_Section.A_B
                            chieu_dai_con -= 2 * SubPoint_List(i, k).F_Bar_Num * 50 + a1
                            so_bar_typical += 2 * SubPoint_List(i, k).F_Bar_Num
                        Else
                            chieu_dai_con -= (SubPoint_List(i, k).C_Section.A_B + 100 - a1)
                        End If
                    Next
                    ' Count is floor(remaining/a1) + 1 plus the typical stirrups, all times
                    ' chan_type. Example: 4900 left, a1 150, none deducted gives 32 + 1 = 33, and
                    ' with chan_type 2 that is 66.
                    num_1 = (Int(chieu_dai_con / a1) + 1) * chan_type + (so_bar_typical * chan_type)
                Else
                    '------------------------------------------------------------------------------
                    Dim chieu_dai_con As Decimal = dim_open_mark
                    Dim so_bar_typical As Integer = 0
                    '==============================================================================================================
                    ' ve doan openmark trai
                    Dim chieu_dai_con_open_1 As Decimal = X_ClearSpan(i) - 2 * dim_open_mark
                    Dim so_bar_typical_open_1 As Integer = 0

                    For k As Integer = 1 To Span_List(i).D_SubPoint_Num
                        ' x0 is measured from the node line X_Node, not the face XR_Node, so a
                        ' sub-point's B_X is taken relative to the node.
                        Dim x0 As Decimal = Xo + X_Node(i - 1) + SubPoint_List(i, k).B_X
                        ' Zone membership: (x11, x12] is left, (x12, x13) is middle and [x13, x14)
                        ' is right. A point exactly on x12 counts left and one on x13 counts
                        ' right. Points at or beyond the faces are not deducted from any zone.
                        If x0 > x11 And x0 <= x12 Then
                            If SubPoint_List(i, k).D_Has_Typical = True Then
                                chieu_dai_con -= SubPoint_List(i, k).C_Section.A_B
                                chieu_dai_con -= 2 * SubPoint_List(i, k).F_Bar_Num * 50 + a1
                                so_bar_typical += 2 * SubPoint_List(i, k).F_Bar_Num
                            Else
                                chieu_dai_con -= (SubPoint_List(i, k).C_Section.A_B + 100 - a1)
                            End If
                        End If
                        '------------------------------------------------------------------------------openmark duoi
                        '------------------------------------------------------------------------------------------------------------
                        If x0 > x12 And x0 < x13 Then
                            If SubPoint_List(i, k).D_Has_Typical = True Then
                                chieu_dai_con_open_1 -= SubPoint_List(i, k).C_Section.A_B
                                chieu_dai_con_open_1 -= 2 * SubPoint_List(i, k).F_Bar_Num * 50 + a2
                                so_bar_typical_open_1 += 2 * SubPoint_List(i, k).F_Bar_Num
                            Else
                                chieu_dai_con_open_1 -= (SubPoint_List(i, k).C_Section.A_B + 100 - a2)
                            End If
                        End If
                    Next
                    '-----------------------------------------------------------------------------
                    If Support_List(i - 1).A_Type = 5 And Support_List(i - 1).D_Has_Stirrup_Typical = True Then
                        ' Only the left support's typical stirrups reduce the left end zone; the
                        ' right support is handled with the right zone below.
                        chieu_dai_con -= (Support_List(i - 1).E_Stirrup_Typical_Num - 1) * 50 + a1
                        so_bar_typical += Support_List(i - 1).E_Stirrup_Typical_Num
                    End If
                    '-------------------------------------------------------------------------------
                    num_1 = (Int(chieu_dai_con / a1) + 1) * chan_type + (so_bar_typical * chan_type)
                    ' Two a2 spacings are removed from the middle zone before counting, so its
                    ' first and last stirrups sit one a2 inside the zone boundaries.
                    chieu_dai_con_open_1 -= 2 * a2
                    num_2 = (Int(chieu_dai_con_open_1 / a2) + 1) * chan_type + (so_bar_typical_open_1 * chan_type)
                    '=================================================================================================================================
                    '------------------------------------------------------------------------------
                    Dim chieu_dai_con_open_3 As Decimal = dim_open_mark
                    Dim so_bar_typical_open_3 As Integer = 0
                    For k As Integer = 1 To Span_List(i).D_SubPoint_Num
                        Dim x0 As Decimal = Xo + X_Node(i - 1) + SubPoint_List(i, k).B_X
                        If x0 >= x13 And x0 < x14 Then
                            If SubPoint_List(i, k).D_Has_Typical = True Then
                                chieu_dai_con_open_3 -= SubPoint_List(i, k).C_Section.A_B
                                chieu_dai_con_open_3 -= 2 * SubPoint_List(i, k).F_Bar_Num * 50 + a1
                                so_bar_typical_open_3 += 2 * SubPoint_List(i, k).F_Bar_Num
                            Else
                                chieu_dai_con_open_3 -= (SubPoint_List(i, k).C_Section.A_B + 100 - a1)
                            End If
                        End If
                    Next
                    '-----------------------------------------------------------------------------
                    If Support_List(i).A_Type = 5 And Support_List(i).D_Has_Stirrup_Typical = True Then
                        chieu_dai_con_open_3 -= (Support_List(i).E_Stirrup_Typical_Num - 1) * 50 + a1
                        so_bar_typical_open_3 += Support_List(i).E_Stirrup_Typical_Num
                    End If
                    num_3 = (Int(chieu_dai_con_open_3 / a1) + 1) * chan_type + (so_bar_typical_open_3 * chan_type)
                    '=================================================================================================================================
                End If
                '================================================================================================================
                s_info1 = num_1 & "%%c" & fi & SYS_MISC_ASymbol & a1
                s_info2 = num_2 & "%%c" & fi & SYS_MISC_ASymbol & a2
                s_info3 = num_3 & "%%c" & fi & SYS_MISC_ASymbol & a1

                ' de ten cho chan thep dai dam-----------------------------------------------------------------------------------------------------------------------------
                Dim h_dam As Decimal = y11 - y12
                ' When the helper reports mid-height bars, the dimension line moves from mid-depth
                ' to half a computed spacing (deltaY) above the bottom face.
                Dim num_bar_Mid As Integer = Return_Bar_Mid_Typical_Num(h_dam)
                Dim n1 As Integer = Int(num_bar_Mid / 2)
                Dim n2 As Integer = num_bar_Mid - n1 * 2
                Dim deltaY As Decimal = Round_10_Lower(h_dam / (num_bar_Mid + 1))
                Dim y_Mid As Decimal = (y11 + y12) / 2
                If num_bar_Mid > 0 Then y_Mid = y12 + deltaY / 2
                ' End stirrups sit 50 inside each face, matching the 50 per end deducted from the
                ' length before counting, and run from top to bottom inset by SYS_Bar_Ao1.
                Add_Line(x11 + 50, y11 - SYS_Bar_Ao1, x11 + 50, y12 + SYS_Bar_Ao1, "LA.TD")
                Add_Line(x14 - 50, y11 - SYS_Bar_Ao1, x14 - 50, y12 + SYS_Bar_Ao1, "LA.TD")
                ' A horizontal line at y_Mid joins the two end stirrups, with a tick mark at each
                ' end.
                Add_Line(x11 + 50, y_Mid, x14 - 50, y_Mid, "LA.KHAC")
                Add_Stick(x11 + 50, y_Mid)
                Add_Stick(x14 - 50, y_Mid)

                Dim x_Bar_info As Decimal

                'vi tri de ten cho chan thep
                '---------------------------------------------------------------
                Dim ghi_chu_the_dai_dam As String = My.Computer.Registry.GetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", Nothing)
                If Stirrup_List(i).C_Distr_Type = 1 Then
                    ' The label block is 5.92 text heights wide and is normally centred on the
                    ' span. Example: with the span centre at 3000 and text height 100, x_Bar_info
                    ' is 2704 and the text centre is 3000. The start is clamped to at least 4 text
                    ' heights right of the left face.
                    x_Bar_info = Math.Max(((x11 + x14) / 2 - 2.96 * SYS_D_TextH_SM), (Xo + XR_Node(i - 1) + 4 * SYS_D_TextH_SM))
                    ' The leader polyline rises from the dimension line to 180 above the beam top,
                    ' then runs right 5.92 text heights under the text.
                    If ghi_chu_the_dai_dam = "TREN" Then
                        Add_PLine2(x_Bar_info, y_Mid, x_Bar_info, y11 + 180, x_Bar_info + 5.92 * SYS_D_TextH_SM, y11 + 180, "LA.KHAC")
                        Add_SoThep(x_Bar_info + 6.92 * SYS_D_TextH_SM, y11 + 180, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, y11 + 180 + 0.32 * SYS_D_TextH_SM, s_info1, 0.65D)
                    ElseIf ghi_chu_the_dai_dam = "DUOI" Then
                        ' Below placement needs no leader; the bar mark sits at 6.1 text heights
                        ' and the count text at 2.96 text heights right of x_Bar_info.
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info1, 0.65D)
                    Else
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info1, 0.65D)
                    End If
                Else
                    '-----------------------ve thanh sat dung danh giao nhau 
                    Add_Line(x12, y11 - SYS_Bar_Ao1, x12, y12 + SYS_Bar_Ao1, "LA.TD")
                    ' In the three-zone case, stirrups are also drawn at the zone boundaries x12
                    ' and x13 and ticked on the dimension line.
                    Add_Line(x13, y11 - SYS_Bar_Ao1, x13, y12 + SYS_Bar_Ao1, "LA.TD")
                    Add_Stick(x12, y_Mid)
                    Add_Stick(x13, y_Mid)

                    ' The left-zone label is centred on the left end zone and shows s_info1 (a1
                    ' spacing).
                    x_Bar_info = ((x11 + x12) / 2 - 2.96 * SYS_D_TextH_SM)
                    If ghi_chu_the_dai_dam = "TREN" Then
                        Add_PLine2(x_Bar_info, y_Mid, x_Bar_info, y11 + 180, x_Bar_info + 5.92 * SYS_D_TextH_SM, y11 + 180, "LA.KHAC")
                        Add_SoThep(x_Bar_info + 6.92 * SYS_D_TextH_SM, y11 + 180, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, y11 + 180 + 0.32 * SYS_D_TextH_SM, s_info1, 0.65D)
                    ElseIf ghi_chu_the_dai_dam = "DUOI" Then
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info1, 0.65D)
                    Else
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info1, 0.65D)
                    End If

                    ' The middle-zone label is centred between x12 and x13 and shows s_info2 (a2
                    ' spacing).
                    x_Bar_info = ((x12 + x13) / 2 - 2.96 * SYS_D_TextH_SM)
                    If ghi_chu_the_dai_dam = "TREN" Then
                        Add_PLine2(x_Bar_info, y_Mid, x_Bar_info, y11 + 180, x_Bar_info + 5.92 * SYS_D_TextH_SM, y11 + 180, "LA.KHAC")
                        Add_SoThep(x_Bar_info + 6.92 * SYS_D_TextH_SM, y11 + 180, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, y11 + 180 + 0.32 * SYS_D_TextH_SM, s_info2, 0.65D)
                    ElseIf ghi_chu_the_dai_dam = "DUOI" Then
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info2, 0.65D)
                    Else
                        Add_SoThep(x_Bar_info + 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info + 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info2, 0.65D)
                    End If

                    ' The right-zone label is mirrored: x_Bar_info is 2.96 text heights right of
                    ' the zone centre and every offset is subtracted, so the text still centres on
                    ' the zone.
                    x_Bar_info = ((x13 + x14) / 2 + 2.96 * SYS_D_TextH_SM)
                    If ghi_chu_the_dai_dam = "TREN" Then
                        ' The leader runs leftward from x_Bar_info, ending under the mirrored bar
                        ' mark and s_info3 text.
                        Add_PLine2(x_Bar_info, y_Mid, x_Bar_info, y11 + 180, x_Bar_info - 5.92 * SYS_D_TextH_SM, y11 + 180, "LA.KHAC")
                        Add_SoThep(x_Bar_info - 6.92 * SYS_D_TextH_SM, y11 + 180, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info - 2.96 * SYS_D_TextH_SM, y11 + 180 + 0.32 * SYS_D_TextH_SM, s_info3, 0.65D)
                    ElseIf ghi_chu_the_dai_dam = "DUOI" Then
                        Add_SoThep(x_Bar_info - 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info - 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info3, 0.65D)
                    Else
                        Add_SoThep(x_Bar_info - 6.1 * SYS_D_TextH_SM, Min_Y - 290, la)
                        Add_Text_M_SMText_With_WF(x_Bar_info - 2.96 * SYS_D_TextH_SM, Min_Y - 323, s_info3, 0.65D)
                    End If

                End If
                '---------------------------------------------------------------
            End With
        Next
    End Sub
End Module
