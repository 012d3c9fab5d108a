' Builds and numbers reinforcement bars for a beam drawing, working entirely on module-level lists
' and counters. Two shaping routines fill Bar_Typical_Mid_List and Bar_Typical_Top_List from the
' span, support, node and rebar data. Five naming routines then give each bar an A_Label, so that
' bars with matching geometry share one number. All naming routines draw from the shared counter
' Bar_Label_Num: Bar_Main_Bottom_Named resets it to 1 and every other one continues from its
' current value, so labels stay distinct only if the main-bottom routine runs first.
' Bar_Typical_Top_Shaped reads Bar_Add_Top_List shapes, so those must already be filled when it
' runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Module molDraw

#Region "Bar Typical Mid"
    ''' <summary>
    ''' Groups consecutive spans whose section height B_H is at least 700 into runs and records one
    ''' typical mid bar per run, extending SYS_Bar_Typical_Mid_Len into the supports at each end.
    ''' Example with four spans of heights 600, 800, 800, 800 and identical sections and narrow
    ''' supports: span 1 is skipped, and spans 2 to 4 become one bar with D_SNode 1 and E_ENode 4.
    ''' </summary>
    Public Sub Bar_Typical_Mid_Shaped()
        Dim Start_Bar As Integer
        Dim End_Bar As Integer
        Dim Sec_B As Decimal
        Dim Sec_H As Decimal

        ' End_Bar defaults to the last span and is overwritten by every group search, since each
        ' search always assigns it before exiting.
        Start_Bar = 1
        End_Bar = Span_Num
        ' The list is rebuilt from scratch each call; entries beyond the new count are left as
        ' they were.
        Bar_Typical_Mid_Num = 0
        ' Progress is guaranteed: every search ends with End_Bar >= Start_Bar, and Start_Bar then
        ' jumps past End_Bar.
        Do While Start_Bar <= Span_Num
            ' Shallow spans get no typical mid bar and are simply stepped over.
            If Span_List(Start_Bar).B_Section.B_H < 700 Then
                Start_Bar = Start_Bar + 1
            Else
                ' Extends the run from Start_Bar until one of three breaks: the last span, a wide
                ' support, or a change of section.
                For i = Start_Bar To Span_Num
                    ' Checked first so that the i + 1 lookup below never reads past the last span.
                    If i = Span_Num Then
                        End_Bar = i
                        Exit For
                    End If
                    ' A support wider than two anchorage lengths ends the run at that support,
                    ' because the bar would not lap across it.
                    If Support_List(i).B_Section.A_B > 2 * SYS_Bar_Typical_Mid_Len Then
                        End_Bar = i
                        Exit For
                    End If
                    ' Any difference in width, height or either offset between span i and span i +
                    ' 1 closes the run at span i.
                    If (Span_List(i).B_Section.A_B <> Span_List(i + 1).B_Section.A_B Or _
                        Span_List(i).B_Section.B_H <> Span_List(i + 1).B_Section.B_H Or _
                        Span_List(i).B_Section.C_Dx <> Span_List(i + 1).B_Section.C_Dx Or _
                        Span_List(i).B_Section.D_Dy <> Span_List(i + 1).B_Section.D_Dy) Then
                        End_Bar = i
                        Exit For
                    End If
                Next
                ' The section of the first span stands for the whole run, which is valid because
                ' the run only contains spans with identical section values.
                Sec_B = Span_List(Start_Bar).B_Section.A_B
                Sec_H = Span_List(Start_Bar).B_Section.B_H
                Bar_Typical_Mid_Num = Bar_Typical_Mid_Num + 1
                With Bar_Typical_Mid_List(Bar_Typical_Mid_Num)
                    ' The number of layers depends only on the section height.
                    .C_Layer_Quantity = Return_Bar_Mid_Typical_Num(Sec_H)
                    ' Nodes are numbered so that span k lies between node k - 1 and node k, which
                    ' is why the start node is one less than the first span.
                    .D_SNode = Start_Bar - 1
                    .E_ENode = End_Bar
                    ' The node coordinate less C_Dx plus A_B locates the far edge of the start
                    ' support; subtracting the anchorage length pushes the bar start back into
                    ' that support.
                    .F_Shape.B_X1 = X_Node(Start_Bar - 1) - Support_List(Start_Bar - 1).B_Section.C_Dx + Support_List(Start_Bar - 1).B_Section.A_B - SYS_Bar_Typical_Mid_Len
                    ' The node coordinate less C_Dx locates the near edge of the end support;
                    ' adding the anchorage length carries the bar into it.
                    .F_Shape.C_X2 = X_Node(End_Bar) - Support_List(End_Bar).B_Section.C_Dx + SYS_Bar_Typical_Mid_Len

                    ' For this bar the total extents Xt1 and Xt2 equal the straight-run ends, so
                    ' the naming routines compare the same length as I_L1.
                    .F_Shape.G_Xt1 = .F_Shape.B_X1
                    .F_Shape.H_Xt2 = .F_Shape.C_X2

                    ' The straight length spans both anchorages. For example, X1 = 1000 and X2 =
                    ' 7400 give I_L1 = 6400.
                    .F_Shape.I_L1 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                    ' The second length is the section width less cover SYS_Bar_Ao on both sides.
                    .F_Shape.J_L2 = Sec_B - 2 * SYS_Bar_Ao
                End With
                ' The next search starts right after this run, so consecutive runs never share a
                ' span.
                Start_Bar = End_Bar + 1
            End If
        Loop
    End Sub
#End Region

#Region "Bar Typical-Top-Shaped"
    ''' <summary>
    ''' Decides span by span whether a typical top bar is needed, and where it starts and ends;
    ''' B_Status marks the spans that get one.
    ''' </summary>
    Public Sub Bar_Typical_Top_Shaped()
        Dim XR_SNode As Decimal
        Dim XL_ENode As Decimal
        Dim X2 As Decimal
        Dim X3 As Decimal
        Dim X1 As Decimal
        Dim Y1 As Decimal
        For i = 1 To Span_Num
            ' The span's capacity ID selects both the capacity record and whether the span is
            ' considered at all.
            Dim Capacity_ID As Integer = Span_List(i).E_BarCapacity_ID
            Dim Cap_Info As Bar_Capacity_Info = Bar_Capacity(Capacity_ID)

            ' Cleared first so that spans that are skipped, or that leave through Exit Select,
            ' keep no bar from an earlier run.
            Bar_Typical_Top_List(i).B_Status = False
            ' Only capacity IDs 3 and 4 can produce a typical top bar; every other ID leaves
            ' B_Status False.
            Select Case Capacity_ID
                Case 3, 4
                    XR_SNode = XR_Node(i - 1)
                    XL_ENode = XL_Node(i)
                    ' The start is a rounded third of the clear span in from the left node's right
                    ' edge, moved back by the lap length. For a clear span of 6000 the unrounded
                    ' third is 2000.
                    X1 = XR_SNode + Round_50(X_ClearSpan(i) / 3) - SYS_Bar_Typical_Top_Len
                    ' The end mirrors X1: a rounded third in from the right node's left edge,
                    ' extended forward by the lap length.
                    X3 = XL_ENode - Round_50(X_ClearSpan(i) / 3) + SYS_Bar_Typical_Top_Len
                    X2 = XR_SNode + X_ClearSpan(i) / 2
                    ' Y1 is the section's D_Dy less the cover SYS_Bar_Ao1.
                    Y1 = Span_List(i).B_Section.D_Dy - SYS_Bar_Ao1
                    ' A bar is made only when the top count at the start node differs from the
                    ' capacity value.
                    If Rebar_List(i).A_SNode.A_Top.A_n <> Cap_Info.A_Capacity Then
                        ' Any positive C_m in the mid-node top layer leaves the span without a
                        ' typical top bar.
                        If Rebar_List(i).B_MNode.A_Top.C_m > 0 Then Exit Select
                        ' Additional top bars that meet this span replace the third-span ends, so
                        ' the typical bar laps onto them instead. When several bars match, the
                        ' last one in the list wins.
                        For j = 1 To Bar_Add_Top_Num
                            With Bar_Add_Top_List(j)
                                ' An add bar at location 1 that ends at the span's left node with
                                ' end type 1 sets X1 to that bar's end less the lap length.
                                If .G_ENode = i - 1 And .D_Loc = 1 And .H_EType = 1 Then X1 = .I_Shape.C_X2 - SYS_Bar_Typical_Top_Len
                                ' An add bar at location 1 that starts at the span's right node
                                ' with start type 1 sets X3 to that bar's start plus the lap
                                ' length.
                                If .E_SNode = i And .D_Loc = 1 And .F_SType = 1 Then X3 = .I_Shape.B_X1 + SYS_Bar_Typical_Top_Len
                            End With
                        Next
                        ' Every bar is made with diameter SYS_Bar_Typical_Top_Fi and a quantity of
                        ' 2; its total extents equal its straight ends.
                        Bar_Typical_Top_List(i).B_Status = True
                        Bar_Typical_Top_List(i).C_Fi = SYS_Bar_Typical_Top_Fi
                        Bar_Typical_Top_List(i).D_Quantity = 2
                        Bar_Typical_Top_List(i).E_Shape.B_X1 = X1
                        Bar_Typical_Top_List(i).E_Shape.C_X2 = X3
                        Bar_Typical_Top_List(i).E_Shape.D_Y1 = Y1
                        Bar_Typical_Top_List(i).E_Shape.G_Xt1 = X1
                        Bar_Typical_Top_List(i).E_Shape.H_Xt2 = X3
                    End If
            End Select
        Next
    End Sub
#End Region

#Region "Bar Main Bottom - Named"
    ''' <summary>
    ''' Gives each main bottom bar a label, reusing the label of the first earlier bar with the same
    ''' shape type and matching lengths; otherwise it takes a new one. Example: lengths 5000, 5000
    ''' and 4000, all of type 1, get labels 1, 1 and 2.
    ''' </summary>
    Public Sub Bar_Main_Bottom_Named()
        ' Restarts the shared counter, which makes this the routine that must run before the other
        ' naming routines.
        Bar_Label_Num = 1
        Bar_Main_Bottom_List(1).A_Label = Bar_Label_Num
        ' Bar 1 already holds label 1; each later bar is compared only with the bars before it, so
        ' the first occurrence of a shape fixes the label.
        For Bar_Main = 2 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(Bar_Main)
                ' Every type is compared on its total extent Xt2 - Xt1; exact Decimal equality is
                ' required, so a 1 mm difference gives a new label.
                Dim Compare = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                ' A bar whose type is not 1, 2 or 3 is not assigned a label here and keeps
                ' whatever A_Label it already had.
                Select Case .F_Shape.A_Type
                    Case 1 'Dang gay
                        Dim Flag As Boolean = False
                        ' Only earlier bars of the same type can donate a label.
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Bottom_List(i)
                                Dim New_Compare = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                If .F_Shape.A_Type = 1 Then
                                    If Compare = New_Compare Then
                                        Bar_Main_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        ' No match was found, so the counter is advanced and the new value becomes
                        ' this bar's label.
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 2 'Xien
                        Dim Temp1 As Decimal
                        Dim Temp2 As Decimal
                        ' Type 2 uses one characteristic length: I_L1 unless it is zero, in which
                        ' case J_L2 is used instead.
                        If .F_Shape.I_L1 = 0 Then
                            Temp1 = .F_Shape.J_L2
                        Else
                            Temp1 = .F_Shape.I_L1
                        End If
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Bottom_List(i)
                                Temp2 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                If .F_Shape.A_Type = 2 Then
                                    Dim Temp3 As Decimal
                                    If .F_Shape.I_L1 = 0 Then
                                        Temp3 = .F_Shape.J_L2
                                    Else
                                        Temp3 = .F_Shape.I_L1
                                    End If
                                    ' Both the total extent and the characteristic length must
                                    ' match.
                                    If Compare = Temp2 And Temp1 = Temp3 Then
                                        Bar_Main_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 3 'Uon
                        ' Type 3 compares its two lengths as an unordered pair.
                        Dim Temp1 As Decimal = .F_Shape.I_L1
                        Dim Temp2 As Decimal = .F_Shape.J_L2
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Bottom_List(i)
                                Dim Temp4 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                Dim Temp5 = .F_Shape.I_L1
                                Dim Temp6 = .F_Shape.J_L2
                                If .F_Shape.A_Type = 3 Then
                                    ' A bar with lengths (300, 500) matches an earlier one with
                                    ' (500, 300), provided the total extents are equal.
                                    If Compare = Temp4 And ((Temp1 = Temp5 And Temp2 = Temp6) Or (Temp1 = Temp6 And Temp2 = Temp5)) Then
                                        Bar_Main_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                End Select
            End With
        Next
    End Sub
#End Region

#Region "Bar Add Bottom - Named"
    ''' <summary>
    ''' Labels additional bottom bars with the same matching rules as the main bottom bars, but also
    ''' requires an equal diameter B_Fi, and continues the counter after the main bottom labels.
    ''' </summary>
    Public Sub Bar_Add_Bottom_Named()
        ' With no additional bottom bars nothing changes, and the counter is not advanced.
        If Bar_Add_Bottom_Num = 0 Then Exit Sub
        ' The first add bar always gets a fresh number, so add bars never share a label with the
        ' main bars.
        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Add_Bottom_List(1).A_Label = Bar_Label_Num
        For Bar_Main = 2 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(Bar_Main)
                Dim Compare As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                Select Case .I_Shape.A_Type
                    Case 1 'Dang gay
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Bottom_List(i)
                                Dim New_Compare As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                If .I_Shape.A_Type = 1 Then
                                    ' Unlike the main bars, an equal diameter is required here, so
                                    ' the same length in two diameters gets two labels.
                                    If Compare = New_Compare And Bar_Add_Bottom_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 2 'Xien
                        Dim Temp1 As Decimal
                        Dim Temp2 As Decimal
                        If .I_Shape.I_L1 = 0 Then
                            Temp1 = .I_Shape.J_L2
                        Else
                            Temp1 = .I_Shape.I_L1
                        End If
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Bottom_List(i)
                                Temp2 = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                If .I_Shape.A_Type = 2 Then
                                    Dim Temp3 As Decimal
                                    If .I_Shape.I_L1 = 0 Then
                                        Temp3 = .I_Shape.J_L2
                                    Else
                                        Temp3 = .I_Shape.I_L1
                                    End If
                                    ' Extent, characteristic length and diameter must all agree.
                                    If Compare = Temp2 And Temp1 = Temp3 And Bar_Add_Bottom_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 3 'Uon
                        Dim Temp1 As Decimal = .I_Shape.I_L1
                        Dim Temp2 As Decimal = .I_Shape.J_L2
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Bottom_List(i)
                                Dim Temp4 As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                Dim Temp5 As Decimal = .I_Shape.I_L1
                                Dim Temp6 As Decimal = .I_Shape.J_L2
                                If .I_Shape.A_Type = 3 Then
                                    ' And binds tighter than Or, so the unbracketed pair test
                                    ' reads the same as the bracketed one used for the main bars.
                                    If Compare = Temp4 And (Temp1 = Temp5 And Temp2 = Temp6 Or Temp1 = Temp6 And Temp2 = Temp5) And Bar_Add_Bottom_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Bottom_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Bottom_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                End Select

            End With
        Next Bar_Main
    End Sub
#End Region

#Region "Bar Main Top - Named"
    ''' <summary>
    ''' Labels main top bars with the same type-based rules as the main bottom bars, continuing the
    ''' shared counter.
    ''' </summary>
    Public Sub Bar_Main_Top_Named()
        ' This routine has no zero-count guard: bar 1 always takes a fresh label.
        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Main_Top_List(1).A_Label = Bar_Label_Num
        For Bar_Main = 2 To Bar_Main_Top_Num
            With Bar_Main_Top_List(Bar_Main)
                ' As for the main bottom bars, diameter plays no part in the match.
                Dim Compare = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                Select Case .F_Shape.A_Type
                    Case 1 'Dang gay
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Top_List(i)
                                Dim New_Compare = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                If .F_Shape.A_Type = 1 Then
                                    If Compare = New_Compare Then
                                        Bar_Main_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 2 'Xien
                        Dim Temp1 As Decimal
                        Dim Temp2 As Decimal
                        If .F_Shape.I_L1 = 0 Then
                            Temp1 = .F_Shape.J_L2
                        Else
                            Temp1 = .F_Shape.I_L1
                        End If
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Top_List(i)
                                Temp2 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                If .F_Shape.A_Type = 2 Then
                                    Dim Temp3 As Decimal
                                    If .F_Shape.I_L1 = 0 Then
                                        Temp3 = .F_Shape.J_L2
                                    Else
                                        Temp3 = .F_Shape.I_L1
                                    End If
                                    If Compare = Temp2 And Temp1 = Temp3 Then
                                        Bar_Main_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 3 'Uon
                        Dim Temp1 As Decimal = .F_Shape.I_L1
                        Dim Temp2 As Decimal = .F_Shape.J_L2
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Main_Top_List(i)
                                Dim Temp4 = .F_Shape.H_Xt2 - .F_Shape.G_Xt1
                                Dim Temp5 = .F_Shape.I_L1
                                Dim Temp6 = .F_Shape.J_L2
                                If .F_Shape.A_Type = 3 Then
                                    If Compare = Temp4 And ((Temp1 = Temp5 And Temp2 = Temp6) Or (Temp1 = Temp6 And Temp2 = Temp5)) Then
                                        Bar_Main_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Main_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                End Select
            End With
        Next Bar_Main
    End Sub
#End Region

#Region "Bar Add Top - Named"
    ''' <summary>
    ''' Labels additional top bars with the same rules as the additional bottom bars, diameter
    ''' included.
    ''' </summary>
    Public Sub Bar_Add_Top_Named()
        ' Skips the routine, and leaves the counter alone, when there are no additional top bars.
        If Bar_Add_Top_Num = 0 Then Exit Sub
        Bar_Label_Num = Bar_Label_Num + 1
        Bar_Add_Top_List(1).A_Label = Bar_Label_Num
        For Bar_Main = 2 To Bar_Add_Top_Num
            With Bar_Add_Top_List(Bar_Main)
                Dim Compare As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                Select Case .I_Shape.A_Type
                    Case 1 'Dang gay
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Top_List(i)
                                Dim New_Compare As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                If .I_Shape.A_Type = 1 Then
                                    ' A match needs the same type, an equal total extent and an
                                    ' equal B_Fi.
                                    If Compare = New_Compare And Bar_Add_Top_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 2 'Xien
                        Dim Temp1 As Decimal
                        Dim Temp2 As Decimal
                        If .I_Shape.I_L1 = 0 Then
                            Temp1 = .I_Shape.J_L2
                        Else
                            Temp1 = .I_Shape.I_L1
                        End If
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Top_List(i)
                                Temp2 = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                If .I_Shape.A_Type = 2 Then
                                    Dim Temp3 As Decimal
                                    If .I_Shape.I_L1 = 0 Then
                                        Temp3 = .I_Shape.J_L2
                                    Else
                                        Temp3 = .I_Shape.I_L1
                                    End If
                                    If Compare = Temp2 And Temp1 = Temp3 And Bar_Add_Top_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                    Case 3 'Uon
                        Dim Temp1 As Decimal = .I_Shape.I_L1
                        Dim Temp2 As Decimal = .I_Shape.J_L2
                        Dim Flag As Boolean = False
                        For i = 1 To Bar_Main - 1
                            With Bar_Add_Top_List(i)
                                Dim Temp4 As Decimal = .I_Shape.H_Xt2 - .I_Shape.G_Xt1
                                Dim Temp5 As Decimal = .I_Shape.I_L1
                                Dim Temp6 As Decimal = .I_Shape.J_L2
                                If .I_Shape.A_Type = 3 Then
                                    If Compare = Temp4 And (Temp1 = Temp5 And Temp2 = Temp6 Or Temp1 = Temp6 And Temp2 = Temp5) And Bar_Add_Top_List(Bar_Main).B_Fi = .B_Fi Then
                                        Bar_Add_Top_List(Bar_Main).A_Label = .A_Label
                                        Flag = True
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If Not Flag Then
                            Bar_Label_Num = Bar_Label_Num + 1
                            Bar_Add_Top_List(Bar_Main).A_Label = Bar_Label_Num
                        End If
                End Select

            End With
        Next Bar_Main
    End Sub
#End Region

#Region "Bar Typical-Top-Named"
    ''' <summary>
    ''' Labels the typical top bars that Bar_Typical_Top_Shaped marked, indexed by span number,
    ''' continuing the shared counter.
    ''' </summary>
    Public Sub Bar_Typical_Top_Named()
        For i = 1 To Span_Num
            ' Spans with B_Status False get no label and are never used as donors.
            If Bar_Typical_Top_List(i).B_Status Then
                Dim Flag As Boolean = False
                For j = 1 To i - 1
                    ' Only total extent Xt2 - Xt1 is compared; the diameter is not checked here,
                    ' although Bar_Typical_Top_Shaped gives every bar the same diameter.
                    If Bar_Typical_Top_List(j).B_Status And Bar_Typical_Top_List(j).E_Shape.H_Xt2 - Bar_Typical_Top_List(j).E_Shape.G_Xt1 = Bar_Typical_Top_List(i).E_Shape.H_Xt2 - Bar_Typical_Top_List(i).E_Shape.G_Xt1 Then
                        Bar_Typical_Top_List(i).A_Label = Bar_Typical_Top_List(j).A_Label
                        Flag = True
                        Exit For
                    End If
                Next
                ' The first span with a new length takes the next counter value; later spans with
                ' that length reuse it.
                If Not Flag Then
                    Bar_Label_Num = Bar_Label_Num + 1
                    Bar_Typical_Top_List(i).A_Label = Bar_Label_Num
                End If
            End If
        Next
    End Sub
#End Region

End Module
