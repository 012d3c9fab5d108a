' Builds the typical mid and top bars of a multi-span beam, then gives every bar group its label
' numbers. The two shaping routines read module-level span, support and node data and fill
' Bar_Typical_Mid_List and Bar_Typical_Top_List. The five naming routines share the counter
' Bar_Label_Num. Bar_Main_Bottom_Named resets it to 1 and the others only increment it, so labels
' stay distinct across groups only when it runs first. Bar_Typical_Top_Shaped reads
' Bar_Add_Top_List shapes, so it must run after those exist. Bar_Typical_Top_Named relies on the
' B_Status and shape values that Bar_Typical_Top_Shaped writes.
Imports System.Configuration.Internal
Imports System.Diagnostics.Eventing
Imports System.Drawing.Design
Imports System.Runtime.Intrinsics
Imports System.Security.Permissions
Imports acp = Autodesk.AutoCAD.Runtime
Imports ad = Autodesk.AutoCAD.DatabaseServices
Imports adr = Autodesk.AutoCAD.Runtime

Partial Module molDraw

    'Kiem tra
    Public Sub Bar_Typical_Mid_Shaped()
        ' Groups consecutive spans with the same section into runs and writes one mid bar record
        ' per run. Each record runs through the run's clear spans and anchors
        ' SYS_Bar_Typical_Mid_Len into the support at each end.
        Dim DS1 As String
        Dim SpanSearchRes As Integer
        Dim SpanSearchStart As Integer
        Dim SpanSearchEnd As Integer
        ' This value is overwritten by the search below each time a run is found.
        SpanSearchEnd = Span_Num 'Nhịp cuối cùng
        ' Records are written from index 1 upward, and Bar_Typical_Mid_Num is the only count of
        ' valid entries. Older entries above it are not cleared.
        Bar_Typical_Mid_Num = 0
        SpanSearchStart = 1
        ' SpanSearchStart moves either by one (skipped span) or to one past the end of a run, so
        ' each span lands in at most one run.
        Do While SpanSearchStart <= Span_Num
            ' Read again on every pass. A value of "NO" skips every span, so no record is made and
            ' the count stays 0. A missing value gives Nothing, which does not equal "NO", so bars
            ' are still allowed.
            DS1 = My.Computer.Registry.GetValue(REGEDIT_MD, "chong_phinh", Nothing)
            ' Spans no taller than SYS_Bar_Typical_Mid_H get no mid bar. GoTo 2 lands just before
            ' Loop, which skips the run search and moves to the next span.
            If Span_List(SpanSearchStart).B_Section.B_H <= SYS_Bar_Typical_Mid_H OrElse DS1 = "NO" Then
                SpanSearchStart = SpanSearchStart + 1
                GoTo 2
            End If
            ' Walks forward to find where the run ends. The run closes at the last span, at a span
            ' whose following support is wider than twice the anchor length, or at a span whose
            ' section differs from the next. With an anchor length of 300, for example, a 700 wide
            ' support ends the run there.
            For SpanSearchRes = SpanSearchStart To Span_Num
                ' This is tested first so that Span_List(SpanSearchRes + 1) below is never read
                ' beyond Span_Num.
                If SpanSearchRes = Span_Num Then
                    SpanSearchEnd = SpanSearchRes
                    Exit For
                End If
                'Kiểm tra chiều daì móc neo mỗi đầu cạnh gối đở
                If Support_List(SpanSearchRes).B_Section.A_B > 2 * SYS_Bar_Typical_Mid_Len Then
                    : SpanSearchEnd = SpanSearchRes : Exit For
                End If

                ' All four section values must equal those of the next span. Any difference ends
                ' the run here, and the next run starts at the following span. Because of this,
                ' every span in a run has the start span's height, which is why the height limit
                ' is checked only at the start.
                If Span_List(SpanSearchRes).B_Section.A_B <> Span_List(SpanSearchRes + 1).B_Section.A_B _
                    Or Span_List(SpanSearchRes).B_Section.B_H <> Span_List(SpanSearchRes + 1).B_Section.B_H _
                    Or Span_List(SpanSearchRes).B_Section.C_Dx <> Span_List(SpanSearchRes + 1).B_Section.C_Dx _
                    Or Span_List(SpanSearchRes).B_Section.D_Dy <> Span_List(SpanSearchRes + 1).B_Section.D_Dy Then
                    SpanSearchEnd = SpanSearchRes
                    Exit For
                End If


            Next
            ''---------------------------------------------------------------------------
            Dim DDDD As Decimal
            ' The start span's width and height stand for the whole run, since the run's spans
            ' share one section.
            DDDD = Span_List(SpanSearchStart).B_Section.A_B
            Dim DDDD11 As Decimal
            DDDD11 = Span_List(SpanSearchStart).B_Section.B_H

            Bar_Typical_Mid_Num = Bar_Typical_Mid_Num + 1
            With Bar_Typical_Mid_List(Bar_Typical_Mid_Num)
                ' The layer count comes from the run's section height.
                .C_Layer_Quantity = Return_Bar_Mid_Typical_Num(DDDD11)
                ' Span i lies between support nodes i-1 and i, so a run of spans s..e spans nodes
                ' s-1..e.
                .D_SNode = SpanSearchStart - 1
                .E_ENode = SpanSearchEnd   'Do .E_ENode khai norlazo la taij Support_List nen sosanhs nay la *Nhip
                ' X_Node minus C_Dx plus A_B is the right face of the start support, and
                ' subtracting the anchor length pushes the bar back into that support. For
                ' example, node 0, C_Dx 150, A_B 300 and length 200 give X1 = 0 - 150 + 300 - 200
                ' = -50.
                .F_Shape.B_X1 = X_Node(SpanSearchStart - 1) - Support_List(SpanSearchStart - 1).B_Section.C_Dx + Support_List(SpanSearchStart - 1).B_Section.A_B - SYS_Bar_Typical_Mid_Len
                ' X_Node minus C_Dx is the left face of the end support, and adding the anchor
                ' length carries the bar into that support. For example, node 6000, C_Dx 150 and
                ' length 200 give 6050.
                .F_Shape.C_X2 = X_Node(SpanSearchEnd) - Support_List(SpanSearchEnd).B_Section.C_Dx + SYS_Bar_Typical_Mid_Len
                .F_Shape.G_Xt1 = .F_Shape.B_X1
                .F_Shape.H_Xt2 = .F_Shape.C_X2
                ' I_L1 is the straight length between the two ends. J_L2 is the section width less
                ' cover SYS_Bar_Ao on both sides.
                .F_Shape.I_L1 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                .F_Shape.J_L2 = DDDD - 2 * SYS_Bar_Ao
            End With
            ' The next search resumes after the last span of this run.
            SpanSearchStart = SpanSearchEnd + 1
2:
        Loop

    End Sub

    ''' <summary>
    ''' For each span with capacity type 3 or 4, makes one pair of top bars placed about a third of
    ''' the clear span in from each support. The ends are pulled in to lap with neighbouring top add
    ''' bars where those exist.
    ''' </summary>
    Public Sub Bar_Typical_Top_Shaped()
        Dim mXR As Decimal      'Toa do x mep phai goi truoc nhip
        Dim mXL As Decimal      'Toa do x mep trai goi sau nhip
        Dim X1 As Decimal      'Toa do x luc bat dau o nhip 1
        Dim X2 As Decimal      'Toa do x luc bat dau o nhip 2
        Dim XL As Decimal      'Toa do x khu vuc giua
        Dim mY As Decimal      'Toa do Y khoi Beam
        Dim i As Integer
        Dim j As Integer
        For i = 1 To Span_Num
            Dim mBarCapInfor1 As Bar_Capacity_Info

            'Neu nhip khong co Add thi tiep tuc sang nhip khac
            mBarCapInfor1 = Bar_Capacity(Span_List(i).E_BarCapacity_ID)

            ' Cleared before any skip, so every span that leaves early stays inactive for
            ' Bar_Typical_Top_Named.
            Bar_Typical_Top_List(i).B_Status = False
            ' Only capacity IDs 3 and 4 get typical top bars. All other spans continue straight to
            ' the next span.
            Select Case Span_List(i).E_BarCapacity_ID
                Case 3, 4
                Case Else
                    : Continue For
            End Select

            'Kiem tra
            mXR = XR_Node(i - 1)
            mXL = XL_Node(i)
            ' The left end is the right edge of the previous support plus Round_50 of a third of
            ' the clear span, minus the lap length. If mXR is 1000, Round_50 returns 2000 and the
            ' length is 300, then X1 = 2700.
            X1 = mXR + Round_50(X_ClearSpan(i) / 3) - SYS_Bar_Typical_Top_Len
            ' Mirror of X1, measured from the left edge of the next support. With mXL 7000, the
            ' same 2000 and 300 give X2 = 5300.
            X2 = mXL - Round_50(X_ClearSpan(i) / 3) + SYS_Bar_Typical_Top_Len
            XL = mXR + X_ClearSpan(i) / 2
            ' The bar height sits SYS_Bar_Ao1 below the section's D_Dy.
            mY = Span_List(i).B_Section.D_Dy - SYS_Bar_Ao1
            ' The span is skipped when the start node's top bar count already equals the capacity.
            ' GoTo 1 lands on Next, so B_Status stays False.
            If Rebar_List(i).A_SNode.A_Top.A_n = mBarCapInfor1.A_Capacity Then
                GoTo 1   'Neu nhip da thep du thi tiep tuc sang nhip khac
            End If
            ' The span is also skipped when the mid node already has top bars counted in C_m.
            If Rebar_List(i).B_MNode.A_Top.C_m > 0 Then
                GoTo 1   'Neu da bo tri cot giua thi tiep tuc qua nhip khac
            End If

            ' Checks every top add bar. When several match, the last one in the list sets the end.
            For j = 1 To Bar_Add_Top_Num
                With Bar_Add_Top_List(j)
                    ' A top add bar of D_Loc 1 that ends at this span's left node with end type 1
                    ' moves X1 to lap the lap length back over that bar's right end.
                    If .G_ENode = i - 1 And .D_Loc = 1 And .H_EType = 1 Then
                        X1 = .I_Shape.C_X2 - SYS_Bar_Typical_Top_Len
                    End If

                    ' A top add bar of D_Loc 1 that starts at this span's right node with start
                    ' type 1 moves X2 to overlap that bar's left end by the lap length.
                    If .E_SNode = i And .D_Loc = 1 And .F_SType = 1 Then
                        X2 = .I_Shape.B_X1 + SYS_Bar_Typical_Top_Len
                    End If
                End With
            Next


            Bar_Typical_Top_List(i).B_Status = True
            ' Diameter and quantity are fixed here, so typical top bars differ only by length when
            ' labelled.
            Bar_Typical_Top_List(i).C_Fi = SYS_Bar_Typical_Top_Fi
            Bar_Typical_Top_List(i).D_Quantity = 2

            ' Xt1 and Xt2 copy the ends, and Bar_Typical_Top_Named compares lengths from these two
            ' fields.
            With Bar_Typical_Top_List(i).E_Shape
                .B_X1 = X1
                .C_X2 = X2
                .D_Y1 = mY
                .G_Xt1 = X1
                .H_Xt2 = X2
            End With

1:
        Next
    End Sub

    ''' <summary>
    ''' Gives bottom main bars labels in list order. A bar reuses the label of the first earlier bar
    ''' with the same shape type and the same lengths; otherwise it takes the next number.
    ''' </summary>
    Public Sub Bar_Main_Bottom_Named()
        Dim i As Integer
        Dim j As Integer
        Dim mL1 As Object
        Dim mL2 As Object
        Dim mL3 As Object

        ' Restarts numbering for the whole labelling pass. Bar 1 always gets label 1 whatever its
        ' type, and index 1 is written even when Bar_Main_Bottom_Num is 0.
        Bar_Label_Num = 1
        Bar_Main_Bottom_List(1).A_Label = Bar_Label_Num

        With Bar_Main_Bottom_List

            ' Each bar is compared only with bars before it, so a label always points back to its
            ' first occurrence.
            For i = 2 To Bar_Main_Bottom_Num
                Dim mMainBarList As Bar_Main_Info = Bar_Main_Bottom_List(i)
                ' mL1 is the total length between Xt1 and Xt2. It is used for every shape type.
                mL1 = mMainBarList.F_Shape.H_Xt2 - mMainBarList.F_Shape.G_Xt1

                Select Case mMainBarList.F_Shape.A_Type
                    Case 1
                        Dim mss As Boolean
                        mss = False

                        ' Only earlier type 1 bars of equal total length count, and the first
                        ' match wins.
                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Bottom_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1

                            If mExistedBar.F_Shape.A_Type = 1 Then
                                If mL1 = mExistedBarL1 Then
                                    Bar_Main_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' When nothing matched, the bar takes a fresh number, which also advances
                        ' the shared counter for later groups.
                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 2
                        ' For type 2 the second length is I_L1, or J_L2 when I_L1 is 0. Earlier
                        ' bars are reduced the same way, so both sides compare like with like.
                        If mMainBarList.F_Shape.I_L1 = 0 Then
                            mL2 = mMainBarList.F_Shape.J_L2
                        Else
                            mL2 = mMainBarList.F_Shape.I_L1
                        End If

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Bottom_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1

                            If mExistedBar.F_Shape.A_Type = 2 Then
                                Dim mExistedL1 As Decimal
                                If mExistedBar.F_Shape.I_L1 = 0 Then
                                    mExistedL1 = mExistedBar.F_Shape.J_L2
                                Else
                                    mExistedL1 = mExistedBar.F_Shape.I_L1
                                End If

                                ' Both the total length and the chosen leg must match. Diameter is
                                ' not compared for main bars.
                                If mL1 = mExistedBarL1 And mL2 = mExistedL1 Then
                                    Bar_Main_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 3
                        ' Type 3 carries two legs, I_L1 and J_L2.
                        mL2 = mMainBarList.F_Shape.I_L1
                        mL3 = mMainBarList.F_Shape.J_L2

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Bottom_List(j)

                            Dim mExistL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1
                            Dim mExistL11 As Decimal = mExistedBar.F_Shape.I_L1
                            Dim mExistL12 As Decimal = mExistedBar.F_Shape.J_L2

                            If mExistedBar.F_Shape.A_Type = 3 Then
                                ' The legs may match in either order, so a mirrored bar shares the
                                ' label. Legs 300/500 match an earlier 500/300 of the same total
                                ' length.
                                If mL1 = mExistL1 And ((mL2 = mExistL11 And mL3 = mExistL12) Or (mL2 = mExistL12 And mL3 = mExistL11)) Then
                                    Bar_Main_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case Else
                        ' Any other shape type gets no label here, and its A_Label keeps whatever
                        ' it held.
                        GoTo 1
                End Select
1:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Labels bottom add bars the same way as bottom main bars. Matching also requires an equal
    ''' diameter B_Fi, and numbers continue from the current counter.
    ''' </summary>
    Public Sub Bar_Add_Bottom_Named()
        Dim i As Integer
        Dim j As Integer
        Dim mL1 As Decimal
        Dim mL2 As Decimal
        Dim mL3 As Decimal

        ' With no add bars nothing is labelled and the counter is left unchanged.
        If Bar_Add_Bottom_Num = 0 Then Exit Sub

        ' Continues from the last label already handed out, so add bar labels never repeat main
        ' bar labels in this pass.
        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Add_Bottom_List(1).A_Label = Bar_Label_Num

        With Bar_Add_Bottom_List

            For i = 2 To Bar_Add_Bottom_Num
                Dim mMainBarList As Bar_Add_Info = Bar_Add_Bottom_List(i)
                mL1 = mMainBarList.I_Shape.H_Xt2 - mMainBarList.I_Shape.G_Xt1

                Select Case mMainBarList.I_Shape.A_Type
                    Case 1
                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Bottom_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1

                            If mExistedBar.I_Shape.A_Type = 1 Then
                                ' Same type and length are not enough here: the diameter must
                                ' match too.
                                If mL1 = mExistedBarL1 And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 2
                        ' The second length is chosen as in the main bar routine, I_L1 unless it
                        ' is 0.
                        If mMainBarList.I_Shape.I_L1 = 0 Then
                            mL2 = mMainBarList.I_Shape.J_L2
                        Else
                            mL2 = mMainBarList.I_Shape.I_L1
                        End If

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Bottom_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1

                            If mExistedBar.I_Shape.A_Type = 2 Then
                                Dim mExistedL1 As Decimal
                                If mExistedBar.I_Shape.I_L1 = 0 Then
                                    mExistedL1 = mExistedBar.I_Shape.J_L2
                                Else
                                    mExistedL1 = mExistedBar.I_Shape.I_L1
                                End If

                                ' Total length, chosen leg and diameter must all be equal to reuse
                                ' a label.
                                If mL1 = mExistedBarL1 And mL2 = mExistedL1 And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 3
                        mL2 = mMainBarList.I_Shape.I_L1
                        mL3 = mMainBarList.I_Shape.J_L2

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Bottom_List(j)


                            Dim mExistL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1
                            Dim mExistL11 As Decimal = mExistedBar.I_Shape.I_L1
                            Dim mExistL12 As Decimal = mExistedBar.I_Shape.J_L2

                            If mExistedBar.I_Shape.A_Type = 3 Then
                                ' In Visual Basic, And binds tighter than Or, so the inner test
                                ' reads as "both legs in order, or both legs swapped", the same
                                ' grouping as the main bar routine.
                                If mL1 = mExistL1 And (mL2 = mExistL11 And mL3 = mExistL12 Or mL2 = mExistL12 And mL3 = mExistL11) And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Bottom_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(i).A_Label = Bar_Label_Num
                        End If
                    Case Else
                        ' Other shape types are left unlabelled.
                        GoTo 1
                End Select
1:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Labels top main bars by the same type and length rules as bottom main bars, without
    ''' comparing diameter, continuing the shared counter.
    ''' </summary>
    Public Sub Bar_Main_Top_Named()
        Dim i As Integer
        Dim j As Integer
        Dim mL1 As Object
        Dim mL2 As Object
        Dim mL3 As Object

        ' Unlike the add routines there is no count check, so index 1 gets a label even when
        ' Bar_Main_Bottom_Num... rather Bar_Main_Top_Num is 0.
        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Main_Top_List(1).A_Label = Bar_Label_Num

        With Bar_Main_Top_List

            ' Earlier bars are searched in list order, and the first one with the same type and
            ' lengths supplies the label.
            For i = 2 To Bar_Main_Top_Num
                Dim mMainBarList As Bar_Main_Info = Bar_Main_Top_List(i)
                mL1 = mMainBarList.F_Shape.H_Xt2 - mMainBarList.F_Shape.G_Xt1

                Select Case mMainBarList.F_Shape.A_Type
                    Case 1
                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Top_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1

                            If mExistedBar.F_Shape.A_Type = 1 Then
                                If mL1 = mExistedBarL1 Then
                                    Bar_Main_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 2
                        ' The second length is taken the same way as for bottom main bars.
                        If mMainBarList.F_Shape.I_L1 = 0 Then
                            mL2 = mMainBarList.F_Shape.J_L2
                        Else
                            mL2 = mMainBarList.F_Shape.I_L1
                        End If

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Top_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1

                            If mExistedBar.F_Shape.A_Type = 2 Then
                                Dim mExistedL1 As Decimal
                                If mExistedBar.F_Shape.I_L1 = 0 Then
                                    mExistedL1 = mExistedBar.F_Shape.J_L2
                                Else
                                    mExistedL1 = mExistedBar.F_Shape.I_L1
                                End If

                                If mL1 = mExistedBarL1 And mL2 = mExistedL1 Then
                                    Bar_Main_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 3
                        mL2 = mMainBarList.F_Shape.I_L1
                        mL3 = mMainBarList.F_Shape.J_L2

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Main_Info = Bar_Main_Top_List(j)

                            Dim mExistL1 As Decimal = mExistedBar.F_Shape.H_Xt2 - mExistedBar.F_Shape.G_Xt1
                            Dim mExistL11 As Decimal = mExistedBar.F_Shape.I_L1
                            Dim mExistL12 As Decimal = mExistedBar.F_Shape.J_L2

                            If mExistedBar.F_Shape.A_Type = 3 Then
                                ' The legs may match in either order, as for bottom main bars.
                                If mL1 = mExistL1 And ((mL2 = mExistL11 And mL3 = mExistL12) Or (mL2 = mExistL12 And mL3 = mExistL11)) Then
                                    Bar_Main_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case Else
                        ' Other shape types keep their current A_Label.
                        GoTo 1
                End Select
1:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Labels top add bars by shape type, lengths and diameter, the same as bottom add bars,
    ''' continuing the shared counter.
    ''' </summary>
    Public Sub Bar_Add_Top_Named()
        Dim i As Integer
        Dim j As Integer
        Dim mL1 As Decimal
        Dim mL2 As Decimal
        Dim mL3 As Decimal

        ' With no top add bars the routine leaves both the list and the counter untouched.
        If Bar_Add_Top_Num = 0 Then Exit Sub

        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Add_Top_List(1).A_Label = Bar_Label_Num

        With Bar_Add_Top_List

            For i = 2 To Bar_Add_Top_Num
                Dim mMainBarList As Bar_Add_Info = Bar_Add_Top_List(i)
                mL1 = mMainBarList.I_Shape.H_Xt2 - mMainBarList.I_Shape.G_Xt1

                Select Case mMainBarList.I_Shape.A_Type
                    Case 1
                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Top_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1

                            If mExistedBar.I_Shape.A_Type = 1 Then
                                ' Type 1 bars share a label only with the same total length and
                                ' the same B_Fi.
                                If mL1 = mExistedBarL1 And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 2
                        If mMainBarList.I_Shape.I_L1 = 0 Then
                            mL2 = mMainBarList.I_Shape.J_L2
                        Else
                            mL2 = mMainBarList.I_Shape.I_L1
                        End If

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Top_List(j)
                            Dim mExistedBarL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1

                            If mExistedBar.I_Shape.A_Type = 2 Then
                                Dim mExistedL1 As Decimal
                                If mExistedBar.I_Shape.I_L1 = 0 Then
                                    mExistedL1 = mExistedBar.I_Shape.J_L2
                                Else
                                    mExistedL1 = mExistedBar.I_Shape.I_L1
                                End If

                                ' Type 2 needs an equal total length, an equal chosen leg and an
                                ' equal diameter.
                                If mL1 = mExistedBarL1 And mL2 = mExistedL1 And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case 3
                        mL2 = mMainBarList.I_Shape.I_L1
                        mL3 = mMainBarList.I_Shape.J_L2

                        Dim mss As Boolean
                        mss = False

                        For j = 1 To i - 1
                            Dim mExistedBar As Bar_Add_Info = Bar_Add_Top_List(j)


                            Dim mExistL1 As Decimal = mExistedBar.I_Shape.H_Xt2 - mExistedBar.I_Shape.G_Xt1
                            Dim mExistL11 As Decimal = mExistedBar.I_Shape.I_L1
                            Dim mExistL12 As Decimal = mExistedBar.I_Shape.J_L2

                            If mExistedBar.I_Shape.A_Type = 3 Then
                                ' The legs are compared in either order, with the diameter
                                ' required to match.
                                If mL1 = mExistL1 And (mL2 = mExistL11 And mL3 = mExistL12 Or mL2 = mExistL12 And mL3 = mExistL11) And mMainBarList.B_Fi = mExistedBar.B_Fi Then
                                    Bar_Add_Top_List(i).A_Label = mExistedBar.A_Label
                                    mss = True
                                    Exit For
                                End If
                            End If
                        Next

                        If mss = False Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(i).A_Label = Bar_Label_Num
                        End If
                    Case Else
                        GoTo 1
                End Select
1:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Labels the typical top bars made by Bar_Typical_Top_Shaped, one entry per span. Active bars
    ''' of equal length share a label, and the rest take new numbers.
    ''' </summary>
    Public Sub Bar_Typical_Top_Named()
        Dim i As Integer
        Dim j As Integer
        Dim mSame As Boolean
        For i = 1 To Span_Num
            ' Inactive spans are skipped and keep their previous A_Label.
            If Bar_Typical_Top_List(i).B_Status = False Then : GoTo 1 : End If
            mSame = False
            For j = 1 To i - 1
                ' Only earlier active entries are compared, by Xt2 minus Xt1. Diameter and count
                ' are the same for all of them, so length alone decides.
                If Bar_Typical_Top_List(j).B_Status = True _
                    And Bar_Typical_Top_List(j).E_Shape.H_Xt2 - Bar_Typical_Top_List(j).E_Shape.G_Xt1 = Bar_Typical_Top_List(i).E_Shape.H_Xt2 - Bar_Typical_Top_List(i).E_Shape.G_Xt1 Then
                    Bar_Typical_Top_List(i).A_Label = Bar_Typical_Top_List(j).A_Label
                    mSame = True
                    Exit For
                End If
            Next

            ' A new length takes the next number from the shared counter.
            If mSame = False Then
                Bar_Label_Num = Bar_Label_Num + 1
                Bar_Typical_Top_List(i).A_Label = Bar_Label_Num
            End If
1:
        Next
    End Sub

End Module
