' Gives each beam bar group its shape lengths and a mark number, and draws the beam's grid axes
' with span dimensions. Every routine reads and writes the shared molSYS_VAR span, stirrup,
' Hungbar, typical-mid and CONKE lists, and increments the single counter
' molSYS_VAR.Bar_Label_Num. Marks therefore continue from one routine to the next, and the order
' in which the caller runs these subs decides the numbering. Within each routine, an entry reuses
' the mark of the first earlier entry with matching lengths (and diameter or type where checked);
' otherwise it takes the next number. Draw_Axis only draws and leaves the marks alone.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput

Partial Module molDraw
    ''' <summary>
    ''' For each span in order, works out the stirrup's inner lengths and an optional sub-shape
    ''' length, stores them in Stirrup_List, and then assigns the main mark A_Label and, where it
    ''' applies, the sub mark H_Sub_Label. Marks are matched only against spans 1 to Sp-1, which
    ''' already hold their stored lengths.
    ''' </summary>
    Public Sub Stirrup_Named_Shaped()
        'Ghi so dinh vi tri Node tren dam
        Dim Sp_Count As Integer = molSYS_VAR.Span_Num
        Dim Sp As Integer
        Dim Section As molSYS_TYPE.Section_Info
        Dim Bar_ID As Integer
        Dim Nb As molSYS_TYPE.Bar_Capacity_Info

        Dim L1 As Decimal, L2 As Decimal
        Dim L_subpoint As Decimal = Nothing

        For Sp = 1 To Sp_Count
            Section = molSYS_VAR.Span_List(Sp).B_Section
            Bar_ID = molSYS_VAR.Span_List(Sp).E_BarCapacity_ID
            Nb = Bar_Capacity(Bar_ID)
            ' These are the default inner lengths: the section width and height minus the cover
            ' SYS_Bar_Ao on both sides. For example, A_B = 300 and SYS_Bar_Ao = 30 give L1 = 240.
            L1 = Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
            L2 = Section.B_H - (2 * molSYS_VAR.SYS_Bar_Ao)
            ' Reset for every span so that a bar capacity with no sub-shape stores 0 here, and an
            ' earlier span's value does not carry over.
            L_subpoint = 0
            ' The bar capacity ID picks a fraction of the inner width. With F_Type_ID = 1 that
            ' fraction replaces L1; with any other type L1 keeps the full inner width and the
            ' fraction becomes L_subpoint. IDs 1, 2, 5 and IDs outside 1 to 9 leave L1 at full
            ' width and L_subpoint at 0.
            Select Case Bar_ID
                Case 1, 2  'C0- C1
                Case 3  ' C2 
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then 'Do thang
                        ' Worked example with an inner width of 240: type 1 gives L1 = 240*2/3+20
                        ' = 180 before Round_10, and any other type gives L_subpoint = 240/3+20 =
                        ' 100 before Round_10.
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 2 / 3 + 20)
                    Else 'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) / 3 + 20)
                    End If
                Case 4  'C3
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then  'Do thang
                        ' Inner width 240 gives 240*3/4+20 = 200 before Round_10 here, and
                        ' 240*2/4+20 = 140 for the sub-shape branch below.
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 3 / 4 + 20)
                    Else  'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 2 / 4 + 20)
                    End If
                Case 5  'D0
                Case 6  'D1
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then  'Do thang
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 3 / 5 + 20)
                    Else  'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) / 5 + 20)
                    End If
                Case 7  'D2
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then  'Do thang
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 4 / 6 + 20)
                    Else  'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 2 / 6 + 20)
                    End If
                Case 8  'D3
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then  'Do thang
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 5 / 8 + 20)
                    Else  'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 2 / 8 + 20)
                    End If
                Case 9  'D4
                    If molSYS_VAR.Stirrup_List(Sp).F_Type_ID = 1 Then  'Do thang
                        L1 = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 6 / 9 + 20)
                    Else  'Do xien
                        L_subpoint = Round_10((Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)) * 3 / 9 + 20)
                    End If
            End Select
            ' The lengths are stored before marking because the matching loops of later spans read
            ' G_Shape and I_Sub_Shape back from Stirrup_List.
            molSYS_VAR.Stirrup_List(Sp).G_Shape.I_L1 = L1
            molSYS_VAR.Stirrup_List(Sp).G_Shape.J_L2 = L2
            molSYS_VAR.Stirrup_List(Sp).I_Sub_Shape.I_L1 = L_subpoint 'subpoint
            ' Span 1 has nothing earlier to match, so it always takes a new main mark.
            If Sp = 1 Then 'Bat dau gan nhan
                molSYS_VAR.Bar_Label_Num += 1
                molSYS_VAR.Stirrup_List(Sp).A_Label = molSYS_VAR.Bar_Label_Num
                Select Case molSYS_VAR.Stirrup_List(Sp).F_Type_ID
                    ' On span 1 the sub mark depends only on the stirrup type (2, 3 or 4), not on
                    ' the bar capacity ID. This differs from the test used for later spans.
                    Case 2, 3, 4 'D3, E1, E3
                        molSYS_VAR.Bar_Label_Num += 1
                        molSYS_VAR.Stirrup_List(Sp).H_Sub_Label = molSYS_VAR.Bar_Label_Num
                End Select
            Else
                Dim Stirrup_Found As Boolean = False
                For A1 = 1 To Sp - 1
                    ' An earlier span's main mark is reused only when L1, L2 and the diameter B_Fi
                    ' are all equal. Exit For keeps the first such span's mark.
                    Select Case molSYS_VAR.Stirrup_List(A1).G_Shape.I_L1 = L1 And molSYS_VAR.Stirrup_List(A1).G_Shape.J_L2 = L2
                        Case True
                            If molSYS_VAR.Stirrup_List(Sp).B_Fi = molSYS_VAR.Stirrup_List(A1).B_Fi Then
                                Stirrup_Found = True
                                molSYS_VAR.Stirrup_List(Sp).A_Label = molSYS_VAR.Stirrup_List(A1).A_Label
                                Exit For
                            End If
                    End Select
                Next

                If Stirrup_Found = False Then 'Gan nhan
                    molSYS_VAR.Bar_Label_Num += 1
                    molSYS_VAR.Stirrup_List(Sp).A_Label = molSYS_VAR.Bar_Label_Num
                End If

                ' Later spans get a sub mark only when the bar capacity is not 1 or 2 and the type
                ' is not 1. In every other case H_Sub_Label is left unchanged.
                If molSYS_VAR.Span_List(Sp).E_BarCapacity_ID <> 1 And molSYS_VAR.Span_List(Sp).E_BarCapacity_ID <> 2 And molSYS_VAR.Stirrup_List(Sp).F_Type_ID <> 1 Then
                    Stirrup_Found = False
                    For A1 = 1 To Sp - 1
                        ' Sub marks are matched on the sub-shape length, the height L2 and the
                        ' stirrup type, not the diameter. Spans whose stored sub length is 0 can
                        ' therefore match each other.
                        If molSYS_VAR.Stirrup_List(A1).I_Sub_Shape.I_L1 = L_subpoint And molSYS_VAR.Stirrup_List(A1).G_Shape.J_L2 = L2 Then
                            If molSYS_VAR.Stirrup_List(A1).F_Type_ID = molSYS_VAR.Stirrup_List(Sp).F_Type_ID Then
                                Stirrup_Found = True
                                molSYS_VAR.Stirrup_List(Sp).H_Sub_Label = molSYS_VAR.Stirrup_List(A1).H_Sub_Label
                                Exit For
                            End If
                        End If
                    Next

                    If Stirrup_Found = False Then 'Gan nhan
                        molSYS_VAR.Bar_Label_Num += 1
                        molSYS_VAR.Stirrup_List(Sp).H_Sub_Label = molSYS_VAR.Bar_Label_Num
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects, across all spans, the subpoints flagged as typical type 2 into Hungbar_List with
    ''' their lengths and insertion point, and then marks the list. Entries with equal diameter and
    ''' lengths share a mark.
    ''' </summary>
    Public Sub Hungbar_Named_Shaped()
        ' The count restarts at zero, so each call rebuilds the list from slot 1 and any slots
        ' beyond the new count are left unused.
        molSYS_VAR.Hungbar_Num = 0
        Dim Sp_Count As Integer = molSYS_VAR.Span_Num
        Dim Sp As Integer
        Dim Distance As Decimal
        Dim Section As molSYS_TYPE.Section_Info
        Dim L1 As Decimal, L2 As Decimal
        For Sp = 1 To Sp_Count
            Section = molSYS_VAR.Span_List(Sp).B_Section
            ' L2 comes from the span's own section height, not the subpoint's, and uses the cover
            ' SYS_Bar_Ao1.
            L2 = Section.B_H - (2 * molSYS_VAR.SYS_Bar_Ao1)
            Dim subpoint_Num As Integer = molSYS_VAR.Span_List(Sp).D_SubPoint_Num
            For sb = 1 To subpoint_Num
                Dim subpoint As molSYS_TYPE.SubPoint_Info = molSYS_VAR.SubPoint_List(Sp, sb)
                ' Only subpoints with D_Has_Typical set and E_Typical_Type equal to 2 produce an
                ' entry; the rest are skipped.
                If subpoint.D_Has_Typical = True And subpoint.E_Typical_Type = 2 Then
                    ' Unlike the stirrups, the cover is added here, so L1 is wider than the
                    ' subpoint section. For example, A_B = 200 and SYS_Bar_Ao1 = 25 give L1 = 250.
                    L1 = subpoint.C_Section.A_B + (2 * molSYS_VAR.SYS_Bar_Ao1)
                    molSYS_VAR.Hungbar_Num += 1
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).B_Fi = subpoint.G_Bar_Fi
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).C_Quantity = subpoint.F_Bar_Num
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).F_Shape.I_L1 = L1
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).F_Shape.J_L2 = L2
                    ' The absolute X is the start node of the span plus the subpoint's offset
                    ' inside the span, moved back by the section's C_Dx and by one cover.
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).F_Shape.B_X1 = (X_Node(Sp - 1) + subpoint.B_X) - subpoint.C_Section.C_Dx - molSYS_VAR.SYS_Bar_Ao1
                    ' The Y is the span section's D_Dy minus its height, raised by 2.4 covers.
                    molSYS_VAR.Hungbar_List(molSYS_VAR.Hungbar_Num).F_Shape.D_Y1 = (Section.D_Dy - Section.B_H) + 2.4 * molSYS_VAR.SYS_Bar_Ao1
                End If
            Next
        Next
        ' With no collected entries, no mark number is taken.
        If molSYS_VAR.Hungbar_Num >= 1 Then
            'Gan nhan thanh thep
            molSYS_VAR.Bar_Label_Num += 1
            molSYS_VAR.Hungbar_List(1).A_Label = molSYS_VAR.Bar_Label_Num
            For A1 = 2 To molSYS_VAR.Hungbar_Num
                Dim Bar_Has_Marked As Boolean = False
                For C1 = 1 To A1 - 1
                    With molSYS_VAR.Hungbar_List(A1)
                        ' The inner loop has no Exit For, so every earlier match overwrites the
                        ' label. Any two earlier matches are equal to each other and already share
                        ' one mark, so the result is the same.
                        Select Case .B_Fi = molSYS_VAR.Hungbar_List(C1).B_Fi And .F_Shape.I_L1 = molSYS_VAR.Hungbar_List(C1).F_Shape.I_L1 And .F_Shape.J_L2 = molSYS_VAR.Hungbar_List(C1).F_Shape.J_L2
                            Case True
                                molSYS_VAR.Hungbar_List(A1).A_Label = molSYS_VAR.Hungbar_List(C1).A_Label
                                Bar_Has_Marked = True
                        End Select
                    End With
                Next
                If Bar_Has_Marked = False Then
                    'Gan nhan
                    molSYS_VAR.Bar_Label_Num += 1
                    molSYS_VAR.Hungbar_List(A1).A_Label = molSYS_VAR.Bar_Label_Num
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives every typical-mid bar two marks in two separate passes: A_Bar_Label grouped only by
    ''' F_Shape.I_L1, and B_Stirrup_Label grouped only by F_Shape.J_L2. An empty list returns before
    ''' any number is taken.
    ''' </summary>
    Public Sub Bar_Typical_Mid_Named()
        If molSYS_VAR.Bar_Typical_Mid_Num = 0 Then Exit Sub
        Dim Bar_Has_Marked As Boolean
        'Gan nhan thanh thep
        molSYS_VAR.Bar_Label_Num += 1
        molSYS_VAR.Bar_Typical_Mid_List(1).A_Bar_Label = molSYS_VAR.Bar_Label_Num
        For A1 = 2 To molSYS_VAR.Bar_Typical_Mid_Num
            Bar_Has_Marked = False
            For C1 = 1 To A1 - 1
                ' Only I_L1 is compared; diameter and J_L2 play no part in this mark.
                Select Case molSYS_VAR.Bar_Typical_Mid_List(A1).F_Shape.I_L1 = molSYS_VAR.Bar_Typical_Mid_List(C1).F_Shape.I_L1
                    Case True
                        molSYS_VAR.Bar_Typical_Mid_List(A1).A_Bar_Label = molSYS_VAR.Bar_Typical_Mid_List(C1).A_Bar_Label
                        Bar_Has_Marked = True
                End Select
            Next
            If Bar_Has_Marked = False Then
                'Gan nhan
                molSYS_VAR.Bar_Label_Num += 1
                molSYS_VAR.Bar_Typical_Mid_List(A1).A_Bar_Label = molSYS_VAR.Bar_Label_Num
            End If
        Next

        ' The stirrup marks start after all the main marks. For example, with the counter at n,
        ' and L1 values 500, 600, 500 and L2 values 300, 300, 400, the main marks are n+1, n+2,
        ' n+1 and the stirrup marks are n+3, n+3, n+4.
        molSYS_VAR.Bar_Label_Num += 1
        molSYS_VAR.Bar_Typical_Mid_List(1).B_Stirrup_Label = molSYS_VAR.Bar_Label_Num
        For A1 = 2 To molSYS_VAR.Bar_Typical_Mid_Num
            Bar_Has_Marked = False
            For C1 = 1 To A1 - 1
                Select Case molSYS_VAR.Bar_Typical_Mid_List(A1).F_Shape.J_L2 = molSYS_VAR.Bar_Typical_Mid_List(C1).F_Shape.J_L2
                    Case True
                        molSYS_VAR.Bar_Typical_Mid_List(A1).B_Stirrup_Label = molSYS_VAR.Bar_Typical_Mid_List(C1).B_Stirrup_Label
                        Bar_Has_Marked = True
                End Select
            Next
            If Bar_Has_Marked = False Then
                'Gan nhan
                molSYS_VAR.Bar_Label_Num += 1
                molSYS_VAR.Bar_Typical_Mid_List(A1).B_Stirrup_Label = molSYS_VAR.Bar_Label_Num
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each span, sets the CONKE flags, mark and length at the start, middle and end nodes, top
    ''' and bottom, from the bar counts in Rebar_List. All flagged slots of a span share one mark,
    ''' taken from an earlier span with the same inner width or else newly numbered.
    ''' </summary>
    Public Sub CONKE_Shaped_Named()
        Dim XL As Decimal
        Dim XR As Decimal
        Dim Node_1 As Decimal
        Dim Node_2 As Decimal
        Dim Node_3 As Decimal
        Dim Sp_Count As Integer = molSYS_VAR.Span_Num
        Dim Sp As Integer
        Dim L1 As Decimal
        Dim BarTemp As Integer
        For Sp = 1 To Sp_Count
            XR = XR_Node(Sp - 1)
            XL = XL_Node(Sp)
            Node_1 = XR + (X_ClearSpan(Sp) / (2 * molSYS_VAR.SYS_Bar_Div_Bottom))
            Node_2 = 0.5 * (XR + XL)
            Node_3 = XL - (X_ClearSpan(Sp) / (2 * molSYS_VAR.SYS_Bar_Div_Bottom))
            Dim Has_Marked As Boolean = False
            Dim Labeled As Boolean = False
            'Tim nhung mang trung vao vi tri can tren sap xep nen
            For A1 = 1 To Sp - 1
                With molSYS_VAR.Span_List(A1).B_Section
                    L1 = .A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                    Select Case L1 = (molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao))
                        Case True 'Trung voi mang can sap xep
                            With molSYS_VAR.CONKE_List(A1)
                                ' A width match counts only when the earlier span has the
                                ' start-top, middle-bottom or end-top slot flagged. An earlier
                                ' span that flagged only its second-layer or other slots is passed
                                ' over.
                                Select Case .A_SNode.A_Top.B_Status = True Or .B_MNode.C_Bottom.B_Status = True _
                                            Or .C_ENode.A_Top.B_Status = True
                                    Case True
                                        If .A_SNode.A_Top.B_Status = True Then
                                            BarTemp = .A_SNode.A_Top.A_Label
                                        End If
                                        If .B_MNode.C_Bottom.B_Status = True Then
                                            BarTemp = .B_MNode.C_Bottom.A_Label
                                        End If
                                        If .C_ENode.A_Top.B_Status = True Then
                                            BarTemp = .C_ENode.A_Top.A_Label
                                        End If
                                        Has_Marked = True
                                        Labeled = True
                                        ' The search stops at the first earlier span that
                                        ' qualifies. Labeled then prevents the counter from being
                                        ' advanced at the end.
                                        Exit For
                                End Select
                            End With
                    End Select
                End With
            Next
            If Has_Marked = False Then 'Khong trung
                'Gan nhan
                BarTemp = molSYS_VAR.Bar_Label_Num + 1
            End If
            ' Has_Marked is reused from here on to record whether any slot of this span gets
            ' flagged.
            Has_Marked = False

            ' All twelve flags are cleared before being set again. This matters because later
            ' spans read these flags back in their width search.
            molSYS_VAR.CONKE_List(Sp).A_SNode.A_Top.B_Status = False
            molSYS_VAR.CONKE_List(Sp).A_SNode.B_Top2.B_Status = False
            molSYS_VAR.CONKE_List(Sp).A_SNode.C_Bottom.B_Status = False
            molSYS_VAR.CONKE_List(Sp).A_SNode.D_Bottom2.B_Status = False

            molSYS_VAR.CONKE_List(Sp).B_MNode.A_Top.B_Status = False
            molSYS_VAR.CONKE_List(Sp).B_MNode.B_Top2.B_Status = False
            molSYS_VAR.CONKE_List(Sp).B_MNode.C_Bottom.B_Status = False
            molSYS_VAR.CONKE_List(Sp).B_MNode.D_Bottom2.B_Status = False

            molSYS_VAR.CONKE_List(Sp).C_ENode.A_Top.B_Status = False
            molSYS_VAR.CONKE_List(Sp).C_ENode.B_Top2.B_Status = False
            molSYS_VAR.CONKE_List(Sp).C_ENode.C_Bottom.B_Status = False
            molSYS_VAR.CONKE_List(Sp).C_ENode.D_Bottom2.B_Status = False

            With molSYS_VAR.Rebar_List(Sp)
                With .A_SNode
                    'Goi As tren a Node dau tap-1 tren
                    With .A_Top
                        ' A slot is flagged only when its bar count is 3 or more. E_k feeds the
                        ' first-layer slot and G_k3 feeds the second-layer slot.
                        If .E_k > 2 Then 'Gia tri so sanh trong  thanh 3 
                            molSYS_VAR.CONKE_List(Sp).A_SNode.A_Top.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).A_SNode.A_Top.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).A_SNode.A_Top.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If
                    End With

                    'Goi As 'tren a Node dau tap 2 tren
                    With .A_Top
                        ' The second top slot B_Top2 is driven by G_k3 of the same A_Top source
                        ' that fed the first slot.
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).A_SNode.B_Top2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).A_SNode.B_Top2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).A_SNode.B_Top2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi a Node dau
                    With .B_Bottom
                        ' The bottom source B_Bottom feeds C_Bottom via E_k and D_Bottom2 via
                        ' G_k3. Each flagged slot stores the inner width as E_L1.
                        If .E_k > 2 Then
                            molSYS_VAR.CONKE_List(Sp).A_SNode.C_Bottom.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).A_SNode.C_Bottom.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).A_SNode.C_Bottom.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi a Node dau Tap 2 duoi
                    With .B_Bottom
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).A_SNode.D_Bottom2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).A_SNode.D_Bottom2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).A_SNode.D_Bottom2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With
                End With

                ' The middle node repeats the start-node rules, writing into the B_MNode slots.
                With .B_MNode
                    'giong chu thich A_snode
                    'Goi As tren mid
                    With .A_Top
                        If .E_k > 2 Then
                            molSYS_VAR.CONKE_List(Sp).B_MNode.A_Top.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).B_MNode.A_Top.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).B_MNode.A_Top.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As 'tren mid tap 2
                    With .A_Top
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).B_MNode.B_Top2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).B_MNode.B_Top2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).B_MNode.B_Top2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi mid
                    With .B_Bottom
                        If .E_k > 2 Then
                            molSYS_VAR.CONKE_List(Sp).B_MNode.C_Bottom.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).B_MNode.C_Bottom.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).B_MNode.C_Bottom.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi mid_tap 2 duoi
                    With .B_Bottom
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).B_MNode.D_Bottom2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).B_MNode.D_Bottom2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).B_MNode.D_Bottom2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With
                End With

                ' The end node repeats the same rules, writing into the C_ENode slots.
                With .C_ENode
                    'giong chu thich A_snode
                    'Goi As tren E Node dau
                    With .A_Top
                        If .E_k > 2 Then
                            molSYS_VAR.CONKE_List(Sp).C_ENode.A_Top.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).C_ENode.A_Top.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).C_ENode.A_Top.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As tren E Node dau_tap 2  tren
                    With .A_Top
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).C_ENode.B_Top2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).C_ENode.B_Top2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).C_ENode.B_Top2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi E node dau
                    With .B_Bottom
                        If .E_k > 2 Then
                            molSYS_VAR.CONKE_List(Sp).C_ENode.C_Bottom.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).C_ENode.C_Bottom.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).C_ENode.C_Bottom.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With

                    'Goi As duoi E node dau_ tap 2 duoi
                    With .B_Bottom
                        If .G_k3 > 2 Then
                            molSYS_VAR.CONKE_List(Sp).C_ENode.D_Bottom2.A_Label = BarTemp
                            molSYS_VAR.CONKE_List(Sp).C_ENode.D_Bottom2.B_Status = True
                            molSYS_VAR.CONKE_List(Sp).C_ENode.D_Bottom2.E_L1 = molSYS_VAR.Span_List(Sp).B_Section.A_B - (2 * molSYS_VAR.SYS_Bar_Ao)
                            Has_Marked = True
                        End If

                    End With
                End With
                ' The tentative number is committed here. For example, with the counter at 7, no
                ' earlier match and one slot flagged, BarTemp is 8 and the counter becomes 8. If
                ' no slot is flagged, the counter stays at 7 and the next span can take 8.
                If Has_Marked = True And Labeled = False Then
                    molSYS_VAR.Bar_Label_Num += 1
                End If

            End With
        Next
    End Sub


    ''' <summary>
    ''' Draws a vertical axis line at every node and a horizontal dimension across each span, offset
    ''' by the insertion point Xo. The nodes are positioned with X_Node.
    ''' </summary>
    Public Sub Draw_Axis(ByVal Xo, ByVal Yo)
        Dim Span_Num As Integer = molSYS_VAR.Span_Num
        Dim Sp As Integer, XN As Object
        Dim Y1 As Decimal
        Dim Y2 As Decimal
        ' The loop runs from node 0, so N spans give N+1 axis lines.
        For Sp = 0 To Span_Num
            XN = Xo + X_Node(Sp)
            ' Every axis line spans the whole drawing: from SYS_DB_H1 above Max_Y down to
            ' SYS_DB_H4 below Min_Y.
            Y1 = molSYS_VAR.Max_Y + molSYS_VAR.SYS_DB_H1
            Y2 = molSYS_VAR.Min_Y - molSYS_VAR.SYS_DB_H4
            molDraw_ORG.Add_Line(XN, Y1, XN, Y2, LA_TRUC())
        Next
        For Sp = 1 To molSYS_VAR.Span_Num
            Dim X01, X02 As Object
            X01 = Xo + X_Node(Sp - 1)
            X02 = Xo + X_Node(Sp)
            ' Each dimension runs between consecutive nodes at the bottom end of the axis lines,
            ' with -2*SYS_D_DimFoot1 passed as the last argument. For example, 3 spans give 3
            ' dimensions.
            molDraw_ORG.Add_DimX(X01, X02, molSYS_VAR.Min_Y - molSYS_VAR.SYS_DB_H4, -2 * molSYS_VAR.SYS_D_DimFoot1)
        Next
    End Sub
End Module
