' Assigns shape dimensions and running bar labels to the stirrups, extra bending bars, mid-span
' typical bars and continuous connection bars of a multi-span beam. It then draws the beam's grid
' axes and their spacing dimensions. Each naming routine walks its items in index order. An item
' takes the label of an earlier item whose shape and diameter match, or else the next number from
' the shared counter Bar_Label_Num. These routines only increase that counter and never reset it,
' so the numbers any one routine hands out depend on how many the routines called before it used
' up.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Partial Module molDraw
#Region "Draw Named Shape"
#Region "Hungbar : Thép Chịu Uốn Thêm"
    ''' <summary>
    ''' Đặt tên shape dựa theo Shape
    ''' </summary>
    Public Sub Stirrup_Named_Shaped()
        ' For each span, computes the stirrup's width L1 and height L2 from the section and cover.
        ' For bar-capacity ids 3, 4 and 6 to 9 it also narrows a closed stirrup (F_Type_ID 1) or
        ' sizes an inner sub-stirrup. The main and sub shapes are then labelled by reusing labels
        ' from earlier spans where possible.
        Dim N As Integer = Span_Num
        Dim i As Integer
        Dim B As Section_Info
        Dim idCapacity As Integer
        Dim mBarCapacity As Bar_Capacity_Info
        Dim m_L1, m_L2, m_Sub_L1 As Decimal

        ' Spans are indexed 1 to Span_Num, and Span_List and Stirrup_List share that index.
        For i = 1 To N
            B = Span_List(i).B_Section
            idCapacity = Span_List(i).E_BarCapacity_ID
            mBarCapacity = Bar_Capacity(idCapacity)
            ' Defaults are the section width and height less cover SYS_Bar_Ao on both faces; for
            ' example, A_B 300 with cover 25 gives L1 = 250. The sub length starts at 0, so ids
            ' without a branch keep no sub shape.
            m_L1 = B.A_B - 2 * SYS_Bar_Ao
            m_L2 = B.B_H - 2 * SYS_Bar_Ao
            m_Sub_L1 = 0
            ' The capacity id picks what fraction of the clear width the stirrup spans, plus 20,
            ' before Round_10. For id 4 with clear width 250, a closed stirrup gives 3*250/4+20 =
            ' 207.5 and an open sub gives 2*250/4+20 = 145, each then passed to Round_10. Ids 1, 2
            ' and 5, and any id outside 1 to 9, keep the defaults.
            Select Case idCapacity
                Case 1, 2

                Case 3
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((2 * (B.A_B - 2 * SYS_Bar_Ao) / 3) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10(((B.A_B - 2 * SYS_Bar_Ao) / 3) + 20)
                    End If
                Case 4
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((3 * (B.A_B - 2 * SYS_Bar_Ao) / 4) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10((2 * (B.A_B - 2 * SYS_Bar_Ao) / 4) + 20)
                    End If
                Case 5

                Case 6
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((3 * (B.A_B - 2 * SYS_Bar_Ao) / 5) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10(((B.A_B - 2 * SYS_Bar_Ao) / 5) + 20)
                    End If
                Case 7
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((4 * (B.A_B - 2 * SYS_Bar_Ao) / 6) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10((2 * (B.A_B - 2 * SYS_Bar_Ao) / 6) + 20)
                    End If
                Case 8
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((5 * (B.A_B - 2 * SYS_Bar_Ao) / 8) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10((2 * (B.A_B - 2 * SYS_Bar_Ao) / 8) + 20)
                    End If
                Case 9
                    If Stirrup_List(i).F_Type_ID = 1 Then
                        'Đai kín
                        m_L1 = Round_10((6 * (B.A_B - 2 * SYS_Bar_Ao) / 9) + 20)
                    Else
                        'Đai hở
                        m_Sub_L1 = Round_10((3 * (B.A_B - 2 * SYS_Bar_Ao) / 9) + 20)
                    End If
            End Select
            ' Values are stored before labelling, so later spans scanning lower indexes compare
            ' against values already written for those spans.
            Stirrup_List(i).G_Shape.I_L1 = m_L1
            Stirrup_List(i).G_Shape.J_L2 = m_L2
            Stirrup_List(i).I_Sub_Shape.I_L1 = m_Sub_L1
            ' The first span always opens a new label. It opens a second one for the sub stirrup
            ' when F_Type_ID is 2, 3 or 4, without checking the capacity id.
            If i = 1 Then
                Bar_Label_Num += 1
                Stirrup_List(i).A_Label = Bar_Label_Num
                Select Case Stirrup_List(i).F_Type_ID
                    Case 2, 3, 4
                        Bar_Label_Num += 1
                        Stirrup_List(i).H_Sub_Label = Bar_Label_Num
                End Select
            Else
                Dim Temp As Boolean = False
                For j = 1 To i - 1
                    ' A later span reuses the label of the first earlier span whose L1, L2 and bar
                    ' diameter B_Fi all match; otherwise it takes the next counter value.
                    If Stirrup_List(j).G_Shape.I_L1 = m_L1 And Stirrup_List(j).G_Shape.J_L2 = m_L2 And Stirrup_List(i).B_Fi = Stirrup_List(j).B_Fi Then
                        Temp = True
                        Stirrup_List(i).A_Label = Stirrup_List(j).A_Label
                        Exit For
                    End If
                Next
                If Temp = False Then
                    Bar_Label_Num += 1
                    Stirrup_List(i).A_Label = Bar_Label_Num
                End If
                ' Sub labels are considered only when the capacity id is neither 1 nor 2 and the
                ' stirrup is not type 1. Matching uses sub L1, main L2 and stirrup type, but not
                ' diameter.
                If Span_List(i).E_BarCapacity_ID <> 1 And Span_List(i).E_BarCapacity_ID <> 2 And Stirrup_List(i).F_Type_ID <> 1 Then
                    Temp = False
                    For j = 1 To i - 1
                        If Stirrup_List(j).I_Sub_Shape.I_L1 = m_Sub_L1 And Stirrup_List(j).G_Shape.J_L2 = m_L2 And Stirrup_List(j).F_Type_ID = Stirrup_List(i).F_Type_ID Then
                            Temp = True
                            Stirrup_List(i).H_Sub_Label = Stirrup_List(j).H_Sub_Label
                            Exit For
                        End If
                    Next
                    If Temp = False Then
                        Bar_Label_Num += 1
                        Stirrup_List(i).H_Sub_Label = Bar_Label_Num
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the extra-bar list from scratch on each call. Hungbar_Num is zeroed, then each
    ''' sub-point with D_Has_Typical set and E_Typical_Type 2 appends one entry, taking spans in
    ''' order and sub-points in order within each span.
    ''' </summary>
    Public Sub Hungbar_Named_Shaped()
        Hungbar_Num = 0
        Dim N As Integer = Span_Num
        Dim m_L1, m_Y1 As Decimal
        Dim i As Integer
        Dim B As Section_Info
        For i = 1 To N
            B = Span_List(i).B_Section
            ' Height L2 is the section height less cover SYS_Bar_Ao1 on both faces, shared by
            ' every entry in the span.
            m_Y1 = B.B_H - 2 * SYS_Bar_Ao1
            For j = 1 To Span_List(i).D_SubPoint_Num
                With SubPoint_List(i, j)
                    If .D_Has_Typical = True And .E_Typical_Type = 2 Then
                        ' Width L1 adds the cover twice to the sub-point's section width, so it is
                        ' wider than that section; for example, A_B 200 with cover 25 gives 250.
                        m_L1 = .C_Section.A_B + 2 * SYS_Bar_Ao1
                        Hungbar_Num += 1
                        Hungbar_List(Hungbar_Num).B_Fi = .G_Bar_Fi
                        Hungbar_List(Hungbar_Num).C_Quantity = .F_Bar_Num
                        Hungbar_List(Hungbar_Num).F_Shape.I_L1 = m_L1
                        Hungbar_List(Hungbar_Num).F_Shape.J_L2 = m_Y1
                        ' X1 places the bar's left end at the span's start node X_Node(i-1) plus
                        ' the sub-point offset B_X, shifted left by the section's C_Dx and one
                        ' cover.
                        Hungbar_List(Hungbar_Num).F_Shape.B_X1 = X_Node(i - 1) + .B_X - .C_Section.C_Dx - SYS_Bar_Ao1
                        ' Y1 sits 2.4 covers above the section bottom D_Dy - B_H; with cover 25
                        ' that is 60 above it.
                        Hungbar_List(Hungbar_Num).F_Shape.D_Y1 = B.D_Dy - B.B_H + (2.4 * (SYS_Bar_Ao1))
                    End If
                End With
            Next
        Next
        'Đặt Name
        If Hungbar_Num < 1 Then Exit Sub
        ' When no entries were found no label is used; otherwise the first entry always takes a
        ' new label.
        Bar_Label_Num += 1
        Hungbar_List(1).A_Label = Bar_Label_Num
        For i = 2 To Hungbar_Num
            Dim Temp As Boolean = False
            For j = 1 To i - 1
                With Hungbar_List(i)
                    ' The match key is diameter, L1 and L2, and position is ignored, so bars at
                    ' different places share a label. The loop does not stop at the first match,
                    ' but entries with equal keys were already given equal labels, so any matching
                    ' earlier entry yields the same label.
                    If .B_Fi = Hungbar_List(j).B_Fi And .F_Shape.I_L1 = Hungbar_List(j).F_Shape.I_L1 And .F_Shape.J_L2 = Hungbar_List(j).F_Shape.J_L2 Then
                        Hungbar_List(i).A_Label = Hungbar_List(j).A_Label
                        Temp = True
                    End If
                End With
            Next
            If Temp = False Then
                Bar_Label_Num += 1
                Hungbar_List(i).A_Label = Bar_Label_Num
            End If
        Next
    End Sub
    ''' <summary>
    ''' Đặt Name cho thép chịu mô men dương tại giữa nhịp
    ''' </summary>
    Public Sub Bar_Typical_Mid_Named()
        ' Returning on an empty list keeps both label series from using up numbers.
        If Bar_Typical_Mid_Num = 0 Then Exit Sub
        Bar_Label_Num += 1
        Bar_Typical_Mid_List(1).A_Bar_Label = Bar_Label_Num
        ' Bar labels are grouped by L1 alone; for example, L1 values 5000, 6000, 5000 with the
        ' counter at 10 give labels 11, 12, 11.
        For i = 2 To Bar_Typical_Mid_Num
            Dim Temp As Boolean = False
            For j = 1 To i - 1
                If Bar_Typical_Mid_List(i).F_Shape.I_L1 = Bar_Typical_Mid_List(j).F_Shape.I_L1 Then
                    Bar_Typical_Mid_List(i).A_Bar_Label = Bar_Typical_Mid_List(j).A_Bar_Label
                    Temp = True
                End If
            Next
            If Temp = False Then
                Bar_Label_Num += 1
                Bar_Typical_Mid_List(i).A_Bar_Label = Bar_Label_Num
            End If
        Next
        'Stirrup Named
        Bar_Label_Num += 1
        ' Stirrup labels form a second series that starts after the bar labels and is grouped by
        ' L2 alone; continuing the example, the first stirrup label is 13.
        Bar_Typical_Mid_List(1).B_Stirrup_Label = Bar_Label_Num
        For i = 2 To Bar_Typical_Mid_Num
            Dim Temp As Boolean = False
            For j = 1 To i - 1
                If Bar_Typical_Mid_List(i).F_Shape.J_L2 = Bar_Typical_Mid_List(j).F_Shape.J_L2 Then
                    Bar_Typical_Mid_List(i).B_Stirrup_Label = Bar_Typical_Mid_List(j).B_Stirrup_Label
                    Temp = True
                End If
            Next
            If Temp = False Then
                Bar_Label_Num += 1
                Bar_Typical_Mid_List(i).B_Stirrup_Label = Bar_Label_Num
            End If
        Next
    End Sub
#End Region

#Region "CONKE : Connection Continous Reinforcement"
    ''' <summary>
    ''' Đặt Nhãn cho thép liên tục
    ''' </summary>
    Public Sub CONKE_Shaped_Named()
        ' For each span, chooses one label LabelU shared by every continuous-bar position in that
        ' span. It reuses the label of an earlier span with the same clear width. A new number is
        ' used only when this span is the first of its width to carry such bars.
        Dim N As Integer = Span_Num
        Dim XR, XL, XU, XM, XD As Decimal
        Dim LabelU, LabelM, LabelD As Integer
        Dim i, j As Integer
        For i = 1 To N
            XR = XR_Node(i - 1)
            XL = XL_Node(i)
            XU = XR + X_ClearSpan(i) / (2 * SYS_Bar_Div_Bottom)
            XM = 0.5 * (XR + XL)
            XD = XL - X_ClearSpan(i) / (2 * SYS_Bar_Div_Bottom)
            'Đặt tên đường thẳng: là tên ngắn nhất của hình học đã được đặt từ trước
            Dim Stt_Span As Boolean = False 'Status Span đã được đặt tên hay chưa
            ' Stt_Node records that the label was inherited, which later stops the counter from
            ' advancing. Stt_Span is reused further down to mean the span actually uses the label.
            Dim Stt_Node As Boolean = False
            For j = 1 To i - 1
                ' Clear widths are compared; both sides subtract the same cover, so this amounts
                ' to equal A_B.
                If Span_List(j).B_Section.A_B - 2 * SYS_Bar_Ao = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao Then
                    Dim Conke_Temp As CONKE_Span_Serial_Info = CONKE_List(j)
                    ' Only the earlier span's start-top, mid-bottom and end-top positions are
                    ' checked, and a span with none of them set is skipped while the search goes
                    ' on. When several are set, the later assignments win: end-top overrides
                    ' mid-bottom, which overrides start-top.
                    If Conke_Temp.A_SNode.A_Top.B_Status = True Or Conke_Temp.B_MNode.C_Bottom.B_Status = True Or Conke_Temp.C_ENode.A_Top.B_Status = True Then
                        If Conke_Temp.A_SNode.A_Top.B_Status = True Then LabelU = Conke_Temp.A_SNode.A_Top.A_Label
                        If Conke_Temp.B_MNode.C_Bottom.B_Status = True Then LabelU = Conke_Temp.B_MNode.C_Bottom.A_Label
                        If Conke_Temp.C_ENode.A_Top.B_Status = True Then LabelU = Conke_Temp.C_ENode.A_Top.A_Label
                        Stt_Span = True
                        Stt_Node = True
                        Exit For
                    End If
                End If
            Next
            ' Without a match the label is only the tentative next number; the counter advances at
            ' the end only if the span uses it.
            If Stt_Span = False Then LabelU = Bar_Label_Num + 1
            'Đặt nhãn cho thép : nếu có thì theo nhãn cũ-- ko có thì mới cấp số mới
            '__________SNode_________
            Stt_Span = False
            ' All twelve status flags are cleared first, so flags left from an earlier call cannot
            ' mark positions that no longer qualify or feed the reuse check of later spans.
            CONKE_List(i).A_SNode.A_Top.B_Status = False
            CONKE_List(i).A_SNode.B_Top2.B_Status = False
            CONKE_List(i).A_SNode.C_Bottom.B_Status = False
            CONKE_List(i).A_SNode.D_Bottom2.B_Status = False
            CONKE_List(i).B_MNode.A_Top.B_Status = False
            CONKE_List(i).B_MNode.B_Top2.B_Status = False
            CONKE_List(i).B_MNode.C_Bottom.B_Status = False
            CONKE_List(i).B_MNode.D_Bottom2.B_Status = False
            CONKE_List(i).C_ENode.A_Top.B_Status = False
            CONKE_List(i).C_ENode.B_Top2.B_Status = False
            CONKE_List(i).C_ENode.C_Bottom.B_Status = False
            CONKE_List(i).C_ENode.D_Bottom2.B_Status = False
            ' Each position gets the label only when its count in Rebar_List exceeds 2: E_k for
            ' the first layer and G_k3 for the second, at top and bottom of the start, mid and end
            ' nodes. Its L1 is set to the section's clear width.
            If Rebar_List(i).A_SNode.A_Top.E_k > 2 Then
                CONKE_List(i).A_SNode.A_Top.A_Label = LabelU
                CONKE_List(i).A_SNode.A_Top.B_Status = True
                CONKE_List(i).A_SNode.A_Top.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).A_SNode.A_Top.G_k3 > 2 Then
                CONKE_List(i).A_SNode.B_Top2.A_Label = LabelU
                CONKE_List(i).A_SNode.B_Top2.B_Status = True
                CONKE_List(i).A_SNode.B_Top2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).A_SNode.B_Bottom.E_k > 2 Then
                CONKE_List(i).A_SNode.C_Bottom.A_Label = LabelU
                CONKE_List(i).A_SNode.C_Bottom.B_Status = True
                CONKE_List(i).A_SNode.C_Bottom.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).A_SNode.B_Bottom.G_k3 > 2 Then
                CONKE_List(i).A_SNode.D_Bottom2.A_Label = LabelU
                CONKE_List(i).A_SNode.D_Bottom2.B_Status = True
                CONKE_List(i).A_SNode.D_Bottom2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            '__________MNode_________
            If Rebar_List(i).B_MNode.A_Top.E_k > 2 Then
                CONKE_List(i).B_MNode.A_Top.A_Label = LabelU
                CONKE_List(i).B_MNode.A_Top.B_Status = True
                CONKE_List(i).B_MNode.A_Top.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).B_MNode.A_Top.G_k3 > 2 Then
                CONKE_List(i).B_MNode.B_Top2.A_Label = LabelU
                CONKE_List(i).B_MNode.B_Top2.B_Status = True
                CONKE_List(i).B_MNode.B_Top2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).B_MNode.B_Bottom.E_k > 2 Then
                CONKE_List(i).B_MNode.C_Bottom.A_Label = LabelU
                CONKE_List(i).B_MNode.C_Bottom.B_Status = True
                CONKE_List(i).B_MNode.C_Bottom.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).B_MNode.B_Bottom.G_k3 > 2 Then
                CONKE_List(i).B_MNode.D_Bottom2.A_Label = LabelU
                CONKE_List(i).B_MNode.D_Bottom2.B_Status = True
                CONKE_List(i).B_MNode.D_Bottom2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            '__________ENode_________
            If Rebar_List(i).C_ENode.A_Top.E_k > 2 Then
                CONKE_List(i).C_ENode.A_Top.A_Label = LabelU
                CONKE_List(i).C_ENode.A_Top.B_Status = True
                CONKE_List(i).C_ENode.A_Top.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).C_ENode.A_Top.G_k3 > 2 Then
                CONKE_List(i).C_ENode.B_Top2.A_Label = LabelU
                CONKE_List(i).C_ENode.B_Top2.B_Status = True
                CONKE_List(i).C_ENode.B_Top2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).C_ENode.B_Bottom.E_k > 2 Then
                CONKE_List(i).C_ENode.C_Bottom.A_Label = LabelU
                CONKE_List(i).C_ENode.C_Bottom.B_Status = True
                CONKE_List(i).C_ENode.C_Bottom.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            If Rebar_List(i).C_ENode.B_Bottom.G_k3 > 2 Then
                CONKE_List(i).C_ENode.D_Bottom2.A_Label = LabelU
                CONKE_List(i).C_ENode.D_Bottom2.B_Status = True
                CONKE_List(i).C_ENode.D_Bottom2.E_L1 = Span_List(i).B_Section.A_B - 2 * SYS_Bar_Ao
                Stt_Span = True
            End If
            'Đếm nhãn cho thép
            If Stt_Span = True And Stt_Node = False Then
                ' For example, with the counter at 7 and span 1 having start-top E_k 3, span 1
                ' gets 8 and the counter becomes 8. Span 2 of the same width then reuses 8 with
                ' Stt_Node set, and the counter stays at 8.
                Bar_Label_Num += 1
            End If
        Next
    End Sub
#End Region
#End Region

#Region "Draw Axis"
    ''' <summary>Vẽ trục cho dầm</summary>
    Public Sub Draw_Axis(ByVal Xo As Object, ByVal Yo As Object)
        ' Draws one vertical axis per node and one horizontal dimension per span, with X positions
        ' shifted by Xo.
        Dim i As Integer
        Dim Xo_Node As Object
        Dim Top_Y1, Top_Y2 As Decimal
        Dim Bottom_Y1, Bottom_Y2 As Decimal
        Dim Left_X1, Left_X2 As Decimal
        Dim Right_X1, Right_X2 As Decimal
        Dim Min_Y0 As Decimal

        'Trục cho nút
        'Trục cho dầm
        For i = 0 To Span_Num
            ' Nodes run from 0 to Span_Num, one more than the number of spans. Each axis runs from
            ' SYS_DB_H1 above Max_Y down to SYS_DB_H4 below Min_Y, on layer "LA.TRUC".
            Xo_Node = Xo + X_Node(i)
            Top_Y1 = Max_Y + SYS_DB_H1
            Bottom_Y1 = Min_Y - SYS_DB_H4

            Add_Line(Xo_Node, Top_Y1, Xo_Node, Bottom_Y1, "LA.TRUC")
        Next
        'Ghi chu kich thuoc truc
        For i = 1 To Span_Num
            Dim Left_Node As Object = Xo + X_Node(i - 1)
            Dim Right_Node As Object = Xo + X_Node(i)
            ' Each span's dimension measures between its two nodes at the axes' lower end and is
            ' passed an offset of -2 * SYS_D_DimFoot1.
            Add_DimX(Left_Node, Right_Node, Min_Y - SYS_DB_H4, -2 * SYS_D_DimFoot1)
        Next
    End Sub
#End Region

End Module
