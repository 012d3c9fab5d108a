' Classifies the beam cross-section at position X into a catalog of distinct section types and
' returns that type's index in Sec_ID. It first reads the span-wide data for the span at X. It
' then scans the module's bar, stirrup, typical-bar and CONKE lists for the items crossing X, and
' fills one Section_Serial_Info from them. That record is compared field by field with each entry
' of Section_List. At the first entry that agrees, the record's labels and stirrup spacing are
' merged into that entry without duplicates; when none agrees, the record is appended at
' Section_Num + 1, so each call may grow Section_List and Section_Num.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Module molDraw

    ''' <summary>
    ''' Sec_ID is the only output and receives the 1-based Section_List index of the matched or
    ''' newly appended section. X is compared with strict inequalities throughout, so a bar or span
    ''' whose end lies exactly at X does not count as crossing it.
    ''' </summary>
    Public Sub Get_Section_Serial(ByVal X As Decimal, ByRef Sec_ID As Integer)
        ' SpanID selects the span-wide data below (section, slab, capacity ID and stirrup record)
        ' and the node used for the stirrup zones. It is used unchecked as an index into Span_List
        ' and Stirrup_List.
        Dim SpanID As Integer = Get_Span_ID_by_X(X)

        ' Each label list collects at most one entry in the lookups below, because every scan
        ' exits after its first match. Element 0 is therefore the label found at X, and the merge
        ' step reads only element 0.
        Dim N_Sec_Serial As New molSYS_TYPE.Section_Serial_Info
        With N_Sec_Serial
            ' Every list that a lookup or merge step adds to is created here, before any Add call.
            .C_Bar.A_Top.A_IBar.A_Label = New ArrayList
            .C_Bar.A_Top.B_MBar.A_Label = New ArrayList
            .C_Bar.A_Top.C_KBar.A_Label = New ArrayList
            .C_Bar.A_Top.D_K3Bar.A_Label = New ArrayList
            .C_Bar.A_Top.E_TBar.A_Label = New ArrayList

            .C_Bar.B_Bottom.A_IBar.A_Label = New ArrayList
            .C_Bar.B_Bottom.B_MBar.A_Label = New ArrayList
            .C_Bar.B_Bottom.C_KBar.A_Label = New ArrayList
            .C_Bar.B_Bottom.D_K3Bar.A_Label = New ArrayList
            .C_Bar.B_Bottom.E_TBar.A_Label = New ArrayList

            .D_Stirrup.B_Main_Stirrup.C_A1 = New ArrayList
            .D_Stirrup.C_Add_Stirrup.C_A1 = New ArrayList

            .E_Bar_Typical_Mid.A_Bar_Label = New ArrayList
            .E_Bar_Typical_Mid.B_Stirrup_Label = New ArrayList

            ' These values come from the span alone, so every position in one span shares them.
            ' Only A_Section and B_Slab take part in the matching below; G_BarCapacity_ID does
            ' not.
            .G_BarCapacity_ID = Span_List(SpanID).E_BarCapacity_ID
            .A_Section = Span_List(SpanID).B_Section
            .B_Slab = Span_List(SpanID).C_Slab

        End With
        'Lấy cốt thép chủ
        For i As Integer = 1 To Bar_Main_Bottom_Num
            ' Only the first bottom main bar in list order whose shape spans X is taken, and its
            ' diameter and count describe the whole layer. Later bars crossing X are ignored. If
            ' no bar crosses X, the label list stays empty and Fi and quantity are not assigned.
            With Bar_Main_Bottom_List(i)
                If (.F_Shape).B_X1 < X And (.F_Shape).C_X2 > X Then
                    N_Sec_Serial.C_Bar.B_Bottom.A_IBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.B_Bottom.A_IBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.B_Bottom.A_IBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm giữa
        For i As Integer = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                ' Additional bottom bars are split by D_Loc: 1 fills the MBar slot here, 2 the
                ' KBar slot and 3 the K3Bar slot below. The same list is rescanned from the start
                ' for each location value, so each slot gets its own first match and other D_Loc
                ' values never land in it.
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 1 Then
                    N_Sec_Serial.C_Bar.B_Bottom.B_MBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.B_Bottom.B_MBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm giữa-giữa phần biên
        For i As Integer = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 2 Then
                    N_Sec_Serial.C_Bar.B_Bottom.C_KBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.B_Bottom.C_KBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm top-bottom
        For i As Integer = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 3 Then
                    N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép chủ top
        For i As Integer = 1 To Bar_Main_Top_Num
            ' Top main and top additional bars follow the same first-match rule as the bottom
            ' ones, using Bar_Main_Top_List and Bar_Add_Top_List with the same D_Loc split into
            ' MBar, KBar and K3Bar.
            With Bar_Main_Top_List(i)
                If (.F_Shape).B_X1 < X And (.F_Shape).C_X2 > X Then
                    N_Sec_Serial.C_Bar.A_Top.A_IBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.A_Top.A_IBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.A_Top.A_IBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm giữa top
        For i As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 1 Then
                    N_Sec_Serial.C_Bar.A_Top.B_MBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.A_Top.B_MBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.A_Top.B_MBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm giữa-giữa phần biên top
        For i As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 2 Then
                    N_Sec_Serial.C_Bar.A_Top.C_KBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.A_Top.C_KBar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.A_Top.C_KBar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm top-bottom
        For i As Integer = 1 To Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If (.I_Shape).B_X1 < X And (.I_Shape).C_X2 > X And .D_Loc = 3 Then
                    N_Sec_Serial.C_Bar.A_Top.D_K3Bar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.A_Top.D_K3Bar.B_Fi = .B_Fi
                    N_Sec_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity = .C_Quantity
                    Exit For
                End If
            End With
        Next i

        'Lấy cốt thép thêm cấu tạo top
        For i As Integer = 1 To Span_Num
            ' The typical top bar list is indexed by span from 1 to Span_Num, and an entry counts
            ' only when B_Status is True. Its diameter is the module value SYS_Bar_Typical_Top_Fi,
            ' and its count is fixed at 2 rather than read from the entry.
            With Bar_Typical_Top_List(i)
                If .B_Status = True And (.E_Shape).B_X1 < X And (.E_Shape).C_X2 > X Then
                    N_Sec_Serial.C_Bar.A_Top.E_TBar.A_Label.Add(.A_Label)
                    N_Sec_Serial.C_Bar.A_Top.E_TBar.B_Fi = SYS_Bar_Typical_Top_Fi
                    N_Sec_Serial.C_Bar.A_Top.E_TBar.C_Quantity = 2
                    Exit For
                End If
            End With
        Next i

        'Cốt đai
        N_Sec_Serial.D_Stirrup.A_Type_ID = Stirrup_List(SpanID).F_Type_ID
        N_Sec_Serial.D_Stirrup.C_Add_Stirrup.A_Label = Stirrup_List(SpanID).H_Sub_Label

        ' Distribution type 1 uses one spacing, D_A1, over the whole span. Type 2 splits the clear
        ' span into quarters: the outer quarters use D_A1 and the middle half uses E_A2. Both
        ' cases add exactly one spacing to C_A1, which the merge step reads as element 0.
        Select Case Stirrup_List(SpanID).C_Distr_Type
            Case 1
                N_Sec_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(SpanID).A_Label
                N_Sec_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(SpanID).B_Fi
                N_Sec_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(SpanID).D_A1)

            Case 2
                Dim x1, x2 As Decimal
                ' Both zone limits are offsets from XR_Node(SpanID - 1). Example: XR_Node(SpanID -
                ' 1) = 1000 and X_ClearSpan(SpanID) = 6000 give x1 = 1000 + 1500 = 2500 and x2 =
                ' 1000 + 4500 = 5500.
                x1 = XR_Node(SpanID - 1) + X_ClearSpan(SpanID) / 4
                x2 = XR_Node(SpanID - 1) + X_ClearSpan(SpanID) * 3 / 4

                ' With those limits, X = 2000 or X = 6000 falls outside the middle half and gets
                ' D_A1, while X = 4000 gets E_A2. X exactly at 2500 or 5500 is neither below x1
                ' nor above x2, so it counts as the middle zone.
                If X < x1 Or X > x2 Then
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(SpanID).A_Label
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(SpanID).B_Fi
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(SpanID).D_A1)
                Else
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.A_Label = Stirrup_List(SpanID).A_Label
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.B_Fi = Stirrup_List(SpanID).B_Fi
                    N_Sec_Serial.D_Stirrup.B_Main_Stirrup.C_A1.Add(Stirrup_List(SpanID).E_A2)

                End If
        End Select

        'Thép cấu tạo giữa
        For i As Integer = 1 To Bar_Typical_Mid_Num
            ' Typical middle bars use the first entry crossing X. Its bar label and stirrup label
            ' are added together, so both lists hold either zero or one entry, which the merge
            ' step relies on when it guards both by A_Bar_Label.Count.
            With Bar_Typical_Mid_List(i)
                If (.F_Shape).B_X1 < X And (.F_Shape).C_X2 > X Then
                    N_Sec_Serial.E_Bar_Typical_Mid.A_Bar_Label.Add(.A_Bar_Label)
                    N_Sec_Serial.E_Bar_Typical_Mid.B_Stirrup_Label.Add(.B_Stirrup_Label)
                    N_Sec_Serial.E_Bar_Typical_Mid.C_Layer_Quantity = .C_Layer_Quantity
                    Exit For
                End If
            End With
        Next i

        ' CONKE data for the top KBar layer is attached only when that layer has more than two
        ' bars. The span is found here from X_Node rather than from SpanID. Within that span the
        ' start, middle and end node entries are tested in that order, so a later active entry
        ' overwrites an earlier one, and the end node wins when several have B_Status True.
        If N_Sec_Serial.C_Bar.A_Top.C_KBar.C_Quantity > 2 Then
            For i As Integer = 1 To Span_Num
                If X_Node(i - 1) < X And X_Node(i) > X Then
                    With CONKE_List(i)
                        If .A_SNode.A_Top.B_Status = True Then N_Sec_Serial.F_CONKE.A_Top = .A_SNode.A_Top
                        If .B_MNode.A_Top.B_Status = True Then N_Sec_Serial.F_CONKE.A_Top = .B_MNode.A_Top
                        If .C_ENode.A_Top.B_Status = True Then N_Sec_Serial.F_CONKE.A_Top = .C_ENode.A_Top
                    End With
                    Exit For
                End If
            Next i
        End If

        ' Same rule for the top K3Bar layer, filling F_CONKE.B_Top2 from the nodes' B_Top2
        ' entries.
        If N_Sec_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity > 2 Then
            For i As Integer = 1 To Span_Num
                If X_Node(i - 1) < X And X_Node(i) > X Then
                    With CONKE_List(i)
                        If .A_SNode.B_Top2.B_Status = True Then N_Sec_Serial.F_CONKE.B_Top2 = .A_SNode.B_Top2
                        If .B_MNode.B_Top2.B_Status = True Then N_Sec_Serial.F_CONKE.B_Top2 = .B_MNode.B_Top2
                        If .C_ENode.B_Top2.B_Status = True Then N_Sec_Serial.F_CONKE.B_Top2 = .C_ENode.B_Top2
                    End With
                    Exit For
                End If
            Next i
        End If

        ' Same rule for the bottom KBar layer, using the nodes' C_Bottom entries.
        If N_Sec_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity > 2 Then
            For i As Integer = 1 To Span_Num
                If X_Node(i - 1) < X And X_Node(i) > X Then
                    With CONKE_List(i)
                        If .A_SNode.C_Bottom.B_Status = True Then N_Sec_Serial.F_CONKE.C_Bottom = .A_SNode.C_Bottom
                        If .B_MNode.C_Bottom.B_Status = True Then N_Sec_Serial.F_CONKE.C_Bottom = .B_MNode.C_Bottom
                        If .C_ENode.C_Bottom.B_Status = True Then N_Sec_Serial.F_CONKE.C_Bottom = .C_ENode.C_Bottom
                    End With
                    Exit For
                End If
            Next i
        End If

        ' Same rule for the bottom K3Bar layer, using the nodes' D_Bottom2 entries.
        If N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity > 2 Then
            For i As Integer = 1 To Span_Num
                If X_Node(i - 1) < X And X_Node(i) > X Then
                    With CONKE_List(i)
                        If .A_SNode.D_Bottom2.B_Status = True Then N_Sec_Serial.F_CONKE.D_Bottom2 = .A_SNode.D_Bottom2
                        If .B_MNode.D_Bottom2.B_Status = True Then N_Sec_Serial.F_CONKE.D_Bottom2 = .B_MNode.D_Bottom2
                        If .C_ENode.D_Bottom2.B_Status = True Then N_Sec_Serial.F_CONKE.D_Bottom2 = .C_ENode.D_Bottom2
                    End With
                    Exit For
                End If
            Next i
        End If


        ' Check ends True only when an existing section matched. Every mismatch jumps to D1 before
        ' Check is touched, so with no match it keeps this False and the record is appended after
        ' the loop.
        Dim Check As Boolean = False
        For i As Integer = 1 To Section_Num
            'Check Section
            If N_Sec_Serial.A_Section.A_B <> Section_List(i).A_Section.A_B Then
                GoTo D1
            End If

            If N_Sec_Serial.A_Section.B_H <> Section_List(i).A_Section.B_H Then
                GoTo D1
            End If

            If N_Sec_Serial.A_Section.C_Dx <> Section_List(i).A_Section.C_Dx Then
                GoTo D1
            End If

            ' Slab sides are compared left, then right. Hf and Cf are compared whatever the enable
            ' flags hold, so two sides both disabled still differ when their Hf or Cf differ.
            If N_Sec_Serial.B_Slab.A_Left.A_Enable <> Section_List(i).B_Slab.A_Left.A_Enable Then
                GoTo D1
            End If

            If N_Sec_Serial.B_Slab.A_Left.B_Hf <> Section_List(i).B_Slab.A_Left.B_Hf Then
                GoTo D1
            End If

            If N_Sec_Serial.B_Slab.A_Left.C_Cf <> Section_List(i).B_Slab.A_Left.C_Cf Then
                GoTo D1
            End If

            If N_Sec_Serial.B_Slab.B_Right.A_Enable <> Section_List(i).B_Slab.B_Right.A_Enable Then
                GoTo D1
            End If

            If N_Sec_Serial.B_Slab.B_Right.B_Hf <> Section_List(i).B_Slab.B_Right.B_Hf Then
                GoTo D1
            End If

            If N_Sec_Serial.B_Slab.B_Right.C_Cf <> Section_List(i).B_Slab.B_Right.C_Cf Then
                GoTo D1
            End If

            'Check Bar
            If N_Sec_Serial.C_Bar.A_Top.A_IBar.B_Fi <> Section_List(i).C_Bar.A_Top.A_IBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.A_IBar.C_Quantity <> Section_List(i).C_Bar.A_Top.A_IBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.B_MBar.B_Fi <> Section_List(i).C_Bar.A_Top.B_MBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.B_MBar.C_Quantity <> Section_List(i).C_Bar.A_Top.B_MBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.C_KBar.B_Fi <> Section_List(i).C_Bar.A_Top.C_KBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.C_KBar.C_Quantity <> Section_List(i).C_Bar.A_Top.C_KBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.D_K3Bar.B_Fi <> Section_List(i).C_Bar.A_Top.D_K3Bar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity <> Section_List(i).C_Bar.A_Top.D_K3Bar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.E_TBar.B_Fi <> Section_List(i).C_Bar.A_Top.E_TBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.A_Top.E_TBar.C_Quantity <> Section_List(i).C_Bar.A_Top.E_TBar.C_Quantity Then
                GoTo D1
            End If

            ' The bottom has no typical-bar slot, so only four bottom layers are compared, against
            ' five on the top.
            If N_Sec_Serial.C_Bar.B_Bottom.A_IBar.B_Fi <> Section_List(i).C_Bar.B_Bottom.A_IBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.A_IBar.C_Quantity <> Section_List(i).C_Bar.B_Bottom.A_IBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.B_MBar.B_Fi <> Section_List(i).C_Bar.B_Bottom.B_MBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity <> Section_List(i).C_Bar.B_Bottom.B_MBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.C_KBar.B_Fi <> Section_List(i).C_Bar.B_Bottom.C_KBar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity <> Section_List(i).C_Bar.B_Bottom.C_KBar.C_Quantity Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.B_Fi <> Section_List(i).C_Bar.B_Bottom.D_K3Bar.B_Fi Then
                GoTo D1
            End If
            If N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity <> Section_List(i).C_Bar.B_Bottom.D_K3Bar.C_Quantity Then
                GoTo D1
            End If

            'Check Stirrup
            If N_Sec_Serial.D_Stirrup.A_Type_ID <> Section_List(i).D_Stirrup.A_Type_ID Then
                GoTo D1
            End If

            ' A matching section may still differ in stirrup spacing. Those spacings are gathered
            ' below instead of splitting the section.
            If N_Sec_Serial.D_Stirrup.B_Main_Stirrup.B_Fi <> Section_List(i).D_Stirrup.B_Main_Stirrup.B_Fi Then
                GoTo D1
            End If

            ' Past this point the section matches, and the new labels are merged in. A label is
            ' added to the stored list only when no equal entry already exists, so each stored
            ' list holds the distinct labels of every position that mapped to this section.
            Check = False
            For j As Integer = 0 To Section_List(i).C_Bar.A_Top.A_IBar.A_Label.Count - 1
                ' The top main label is read at index 0 without a quantity guard, so a top main
                ' bar must have been found at X for this step.
                If Section_List(i).C_Bar.A_Top.A_IBar.A_Label(j) = N_Sec_Serial.C_Bar.A_Top.A_IBar.A_Label(0) Then
                    Check = True
                    Exit For
                End If
            Next j
            If Check = False Then
                Section_List(i).C_Bar.A_Top.A_IBar.A_Label.Add(N_Sec_Serial.C_Bar.A_Top.A_IBar.A_Label(0))
            End If

            ' Additional and typical layers are merged only when the new record has a quantity
            ' above 0 in them, the same quantity used in the match. A layer with no bar at X
            ' therefore adds no label.
            If N_Sec_Serial.C_Bar.A_Top.B_MBar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.A_Top.B_MBar.A_Label.Count - 1
                    If Section_List(i).C_Bar.A_Top.B_MBar.A_Label(j) = N_Sec_Serial.C_Bar.A_Top.B_MBar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.A_Top.B_MBar.A_Label.Add(N_Sec_Serial.C_Bar.A_Top.B_MBar.A_Label(0))
                End If
            End If

            If N_Sec_Serial.C_Bar.A_Top.C_KBar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.A_Top.C_KBar.A_Label.Count - 1
                    If Section_List(i).C_Bar.A_Top.C_KBar.A_Label(j) = N_Sec_Serial.C_Bar.A_Top.C_KBar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.A_Top.C_KBar.A_Label.Add(N_Sec_Serial.C_Bar.A_Top.C_KBar.A_Label(0))
                End If
            End If

            If N_Sec_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.A_Top.D_K3Bar.A_Label.Count - 1
                    If Section_List(i).C_Bar.A_Top.D_K3Bar.A_Label(j) = N_Sec_Serial.C_Bar.A_Top.D_K3Bar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.A_Top.D_K3Bar.A_Label.Add(N_Sec_Serial.C_Bar.A_Top.D_K3Bar.A_Label(0))
                End If
            End If

            If N_Sec_Serial.C_Bar.A_Top.E_TBar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.A_Top.E_TBar.A_Label.Count - 1
                    If Section_List(i).C_Bar.A_Top.E_TBar.A_Label(j) = N_Sec_Serial.C_Bar.A_Top.E_TBar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.A_Top.E_TBar.A_Label.Add(N_Sec_Serial.C_Bar.A_Top.E_TBar.A_Label(0))
                End If
            End If

            ' Bottom main labels follow the same unguarded rule as the top main label, so a bottom
            ' main bar must have been found at X.
            Check = False
            For j As Integer = 0 To Section_List(i).C_Bar.B_Bottom.A_IBar.A_Label.Count - 1
                If Section_List(i).C_Bar.B_Bottom.A_IBar.A_Label(j) = N_Sec_Serial.C_Bar.B_Bottom.A_IBar.A_Label(0) Then
                    Check = True
                    Exit For
                End If
            Next j
            If Check = False Then
                Section_List(i).C_Bar.B_Bottom.A_IBar.A_Label.Add(N_Sec_Serial.C_Bar.B_Bottom.A_IBar.A_Label(0))
            End If

            If N_Sec_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.B_Bottom.B_MBar.A_Label.Count - 1
                    If Section_List(i).C_Bar.B_Bottom.B_MBar.A_Label(j) = N_Sec_Serial.C_Bar.B_Bottom.B_MBar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.B_Bottom.B_MBar.A_Label.Add(N_Sec_Serial.C_Bar.B_Bottom.B_MBar.A_Label(0))
                End If
            End If

            If N_Sec_Serial.C_Bar.B_Bottom.C_KBar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.B_Bottom.C_KBar.A_Label.Count - 1
                    If Section_List(i).C_Bar.B_Bottom.C_KBar.A_Label(j) = N_Sec_Serial.C_Bar.B_Bottom.C_KBar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.B_Bottom.C_KBar.A_Label.Add(N_Sec_Serial.C_Bar.B_Bottom.C_KBar.A_Label(0))
                End If
            End If

            If N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).C_Bar.B_Bottom.D_K3Bar.A_Label.Count - 1
                    If Section_List(i).C_Bar.B_Bottom.D_K3Bar.A_Label(j) = N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).C_Bar.B_Bottom.D_K3Bar.A_Label.Add(N_Sec_Serial.C_Bar.B_Bottom.D_K3Bar.A_Label(0))
                End If
            End If

            'Check Stirrup
            Check = False
            ' The stirrup spacing list gathers each distinct spacing seen for this section. For
            ' example, D_A1 from an end zone and E_A2 from the middle zone of a span both land
            ' here when the two positions match the same entry.
            For j As Integer = 0 To Section_List(i).D_Stirrup.B_Main_Stirrup.C_A1.Count - 1
                If Section_List(i).D_Stirrup.B_Main_Stirrup.C_A1(j) = N_Sec_Serial.D_Stirrup.B_Main_Stirrup.C_A1(0) Then
                    Check = True
                    Exit For
                End If
            Next j
            If Check = False Then
                Section_List(i).D_Stirrup.B_Main_Stirrup.C_A1.Add(N_Sec_Serial.D_Stirrup.B_Main_Stirrup.C_A1(0))
            End If

            'Check typical middle

            If N_Sec_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count > 0 Then
                ' The typical middle bar label and its stirrup label are deduplicated as separate
                ' lists. Their entries can therefore drift apart by position, and pairing by index
                ' is not kept.
                Check = False
                For j As Integer = 0 To Section_List(i).E_Bar_Typical_Mid.A_Bar_Label.Count - 1
                    If Section_List(i).E_Bar_Typical_Mid.A_Bar_Label(j) = N_Sec_Serial.E_Bar_Typical_Mid.A_Bar_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).E_Bar_Typical_Mid.A_Bar_Label.Add(N_Sec_Serial.E_Bar_Typical_Mid.A_Bar_Label(0))
                End If
            End If

            ' Guarded by the bar label count rather than its own list, since both lists were
            ' filled together at the lookup.
            If N_Sec_Serial.E_Bar_Typical_Mid.A_Bar_Label.Count > 0 Then
                Check = False
                For j As Integer = 0 To Section_List(i).E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1
                    If Section_List(i).E_Bar_Typical_Mid.B_Stirrup_Label(j) = N_Sec_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(0) Then
                        Check = True
                        Exit For
                    End If
                Next j
                If Check = False Then
                    Section_List(i).E_Bar_Typical_Mid.B_Stirrup_Label.Add(N_Sec_Serial.E_Bar_Typical_Mid.B_Stirrup_Label(0))
                End If
            End If
            ' A match ends the search at the first agreeing entry. If Section_List ever held two
            ' entries with equal keys, the lower index would be the one returned.
            Check = True
            Sec_ID = i
            Exit For
' D1 labels the Next, so a failed comparison moves on to the next stored section instead of
' leaving the loop.
D1:     Next i

        ' No stored section agreed, so the record is appended at the next 1-based index and that
        ' index is returned. Section_List must already have room for Section_Num + 1 entries.
        If Check = False Then
            Section_Num += 1
            Section_List(Section_Num) = N_Sec_Serial
            Sec_ID = Section_Num
        End If
    End Sub

End Module
