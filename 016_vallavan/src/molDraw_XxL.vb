' Draws the beam's main top reinforcing bars and their callouts into the drawing, one bar at a
' time, from the shared list molSYS_VAR.Bar_Main_Top_List. Each bar's shape offsets are added to
' the caller's origin, and the shape type picks the drawing routine: straight, hooked at one end,
' or hooked at both ends. After each bar is drawn, each end that is not the beam's first or last
' node gets a label and a leader line. A top additional bar that meets the main bar at that node
' is looked up in Bar_Add_Top_List, and if one is found the label names both bars. Both lists and
' their counts must be filled before this runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Exapp = Microsoft.Office.Interop.Excel.Application
Partial Module molDraw

    ''' <summary>
    ''' Xo and Yo are the drawing origin, and every shape coordinate of a bar is relative to it.
    ''' Bars are read from index 1 to Bar_Main_Top_Num, so the list is 1-based and nothing is drawn
    ''' when the count is zero.
    ''' </summary>
    Public Sub Draw_Bar_Main_Top(Xo As Double, Yo As Double)
        Dim N As Integer = molSYS_VAR.Bar_Main_Top_Num
        For i = 1 To N
            Dim myBar As molSYS_TYPE.Bar_Main_Info = molSYS_VAR.Bar_Main_Top_List(i)
            ' The key is quantity and diameter, each padded to two digits, then the label. For
            ' example, 3 bars of diameter 20 labelled "A" give "0320A". A value of 100 or more is
            ' not cut and takes three digits.
            Dim TN As String = myBar.C_Quantity.ToString("00") & myBar.B_Fi.ToString("00") & myBar.A_Label
            ' Coordinates become Decimal before they go to the geometry and labelling helpers. Yt1
            ' is the bar's main level, and Yt2 and Yt3 are the levels at the hooked ends.
            Dim X1 As Decimal = CDec(Xo + myBar.F_Shape.B_X1)
            Dim X2 As Decimal = CDec(Xo + myBar.F_Shape.C_X2)
            Dim Yt1 As Decimal = CDec(Yo + myBar.F_Shape.D_Y1)
            Dim Yt2 As Decimal = CDec(Yo + myBar.F_Shape.E_Y2)
            Dim Yt3 As Decimal = CDec(Yo + myBar.F_Shape.F_Y3)
            ' Types 1, 2 and 3 are handled. A bar of any other type is skipped with no geometry
            ' and no label.
            Select Case myBar.F_Shape.A_Type
                Case 1
                    ' The result buffer is built from the bar's full span on layer LA_TC, with key
                    ' TN and 11, and is handed to the drawing routine as its last argument.
                    Dim filter As ResultBuffer = Get_Line_With_XData_And_Key(X1, Yt1, X2, Yt1, LA_TC, TN, 11)
                    THEP_THANG_DAM(0, 0, X1, Yt1, X2, Yt1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, "MIVELIA.MBD.TCT.MB", filter)
                    Dim Tag As Boolean = False
                    ' A start node of 0 is the beam's first node, which gets no label. Any other
                    ' start node gets a callout placed 50 units left of and 100 units above the
                    ' bar end.
                    If myBar.D_SNode <> 0 Then
                        Dim nt As Integer = Bar_Add_Top_Num
                        For j = 1 To nt
                            Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                            ' Only a top additional bar with D_Loc 1, start type 2 and the same
                            ' start node counts. The first match wins because of Exit For.
                            If myBar.D_SNode = mybarO.E_SNode And mybarO.F_SType = 2 And mybarO.D_Loc = 1 Then
                                ' For a bar starting at X1=1000, Yt1=500, the combined label sits
                                ' at (950, 600) and the leader runs from (1000, 500) to it.
                                Add_Bar_Label_2(X1 - 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, True)
                                Add_Line(X1, Yt1, X1 - 50, Yt1 + 100, LA_KHAC)
                                Tag = True
                                Exit For
                            End If
                        Next
                        ' No matching additional bar was found, so the label shows only the main
                        ' bar.
                        If Tag = False Then
                            Add_Bar_Label(X1 - 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, True)
                            Add_Line(X1, Yt1, X1 - 50, Yt1 + 100, LA_KHAC)
                        End If
                    End If
                    ' An end node equal to Span_Num is the beam's last node and gets no label.
                    ' Other end nodes are labelled to the right at X2+50.
                    If myBar.E_ENode <> Span_Num Then
                        ' Tag still holds the start-side result and must be cleared here. Without
                        ' this, a match found at the start would stop the end label from being
                        ' drawn.
                        Tag = False
                        Dim nt As Integer = Bar_Add_Top_Num
                        For j = 1 To nt
                            Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                            ' The end-side match uses the additional bar's end node G_ENode and
                            ' end type H_EType, mirroring the start-side test.
                            If myBar.E_ENode = mybarO.G_ENode And mybarO.H_EType = 2 And mybarO.D_Loc = 1 Then
                                Add_Bar_Label_2(X2 + 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, False)
                                Add_Line(X2, Yt1, X2 + 50, Yt1 + 100, LA_KHAC)
                                Tag = True
                                Exit For
                            End If
                        Next
                        If Tag = False Then
                            Add_Bar_Label(X2 + 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, False)
                            Add_Line(X2, Yt1, X2 + 50, Yt1 + 100, LA_KHAC)
                        End If
                    End If
                Case 2
                    ' I_L1 picks which end carries the single hook. When it is 0, the hook is at
                    ' X2 and reaches down to Yt3.
                    If myBar.F_Shape.I_L1 = 0 Then
                        'Moc lom sang trai
                        Dim filter As ResultBuffer = Get_Line_With_XData_And_Key(X1, Yt1, X2 - SYS_Bar_Ao1, Yt1, LA_TC, TN, 11)
                        ' The hook depth passed is Yt1 minus Yt3. For example, Yt1=500 and Yt3=300
                        ' give 200.
                        THEP_1_MOC_DAM(0, 0, X1, Yt1, X2, Yt1, Yt1 - Yt3, "BR", General_Info.A_Label.Trim, General_Info.C_Quantity, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, "MIVELIA.MBD.TCT.MB", filter)
                        Dim Tag As Boolean = False
                        If myBar.D_SNode <> 0 Then
                            Dim nt As Integer = Bar_Add_Top_Num
                            For j = 1 To nt
                                Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                                If myBar.D_SNode = mybarO.E_SNode And mybarO.F_SType = 2 And mybarO.D_Loc = 1 Then
                                    Add_Bar_Label_2(X1 - 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, True)
                                    Add_Line(X1, Yt1, X1 - 50, Yt1 + 100, LA_KHAC)
                                    Tag = True
                                    Exit For
                                End If
                            Next
                            If Tag = False Then
                                Add_Bar_Label(X1 - 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, True)
                                Add_Line(X1, Yt1, X1 - 50, Yt1 + 100, LA_KHAC)
                            End If
                        End If
                        If myBar.E_ENode <> Span_Num Then
                            Tag = False
                            Dim nt As Integer = Bar_Add_Top_Num
                            For j = 1 To nt
                                Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                                If myBar.E_ENode = mybarO.G_ENode And mybarO.H_EType = 2 And mybarO.D_Loc = 1 Then
                                    ' The end callout is anchored at Yt3, the hook level, rather
                                    ' than at Yt1, because this end is the hooked one.
                                    Add_Bar_Label_2(X2 + 50, Yt3 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, False)
                                    Add_Line(X2, Yt3, X2 + 50, Yt3 + 100, LA_KHAC)
                                    Tag = True
                                    Exit For
                                End If
                            Next
                            If Tag = False Then
                                Add_Bar_Label(X2 + 50, Yt3 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, False)
                                Add_Line(X2, Yt3, X2 + 50, Yt3 + 100, LA_KHAC)
                            End If
                        End If
                    Else
                        'Moc lom sang phai
                        Dim filter As ResultBuffer = Get_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Yt1, X2, Yt1, LA_TC, TN, 11)
                        THEP_1_MOC_DAM(0, 0, X1, Yt1, X2, Yt1, Yt1 - Yt2, "BL", General_Info.A_Label.Trim, General_Info.C_Quantity, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, "MIVELIA.MBD.TCT.MB", filter)
                        Dim Tag As Boolean = False
                        If myBar.D_SNode <> 0 Then
                            Dim nt As Integer = Bar_Add_Top_Num
                            For j = 1 To nt
                                Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                                If myBar.D_SNode = mybarO.E_SNode And mybarO.F_SType = 2 And mybarO.D_Loc = 1 Then
                                    ' The start callout is anchored at the hook level Yt2, while
                                    ' the straight end below keeps Yt1.
                                    Add_Bar_Label_2(X1 - 50, Yt2 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, True)
                                    Add_Line(X1, Yt2, X1 - 50, Yt2 + 100, LA_KHAC)
                                    Tag = True
                                    Exit For
                                End If
                            Next
                            If Tag = False Then
                                Add_Bar_Label(X1 - 50, Yt2 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, True)
                                Add_Line(X1, Yt2, X1 - 50, Yt2 + 100, LA_KHAC)
                            End If
                        End If
                        If myBar.E_ENode <> Span_Num Then
                            Tag = False
                            Dim nt As Integer = Bar_Add_Top_Num
                            For j = 1 To nt
                                Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                                If myBar.E_ENode = mybarO.G_ENode And mybarO.H_EType = 2 And mybarO.D_Loc = 1 Then
                                    Add_Bar_Label_2(X2 + 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, False)
                                    Add_Line(X2, Yt1, X2 + 50, Yt1 + 100, LA_KHAC)
                                    Tag = True
                                    Exit For
                                End If
                            Next
                            If Tag = False Then
                                Add_Bar_Label(X2 + 50, Yt1 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, False)
                                Add_Line(X2, Yt1, X2 + 50, Yt1 + 100, LA_KHAC)
                            End If
                        End If
                    End If
                Case 3
                    'moc lom hai dau
                    Dim filter As ResultBuffer = Get_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Yt1, X2 - SYS_Bar_Ao1, Yt1, LA_TC, TN, 11)
                    THEP_2_MOC_DAM(0, 0, X1, Yt1, X2, Yt1, Yt1 - Yt2, Yt1 - Yt3, "B", LA_TC, General_Info.A_Label.Trim, General_Info.C_Quantity, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, "MIVELIA.MBD.TCT.MB", filter)
                    Dim Tag As Boolean = False
                    If myBar.D_SNode <> 0 Then
                        Dim nt As Integer = Bar_Add_Top_Num
                        For j = 1 To nt
                            Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                            If myBar.D_SNode = mybarO.E_SNode And mybarO.F_SType = 2 And mybarO.D_Loc = 1 Then
                                ' The start callout is anchored at Yt2, the start hook level, as
                                ' in the left-hook case of type 2.
                                Add_Bar_Label_2(X1 - 50, Yt2 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, True)
                                Add_Line(X1, Yt2, X1 - 50, Yt2 + 100, LA_KHAC)
                                Tag = True
                                Exit For
                            End If
                        Next
                        If Tag = False Then
                            Add_Bar_Label(X1 - 50, Yt2 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, True)
                            Add_Line(X1, Yt2, X1 - 50, Yt2 + 100, LA_KHAC)
                        End If
                    End If
                    If myBar.E_ENode <> Span_Num Then
                        ' Tag is reset so the end-side search starts clear of the start-side
                        ' result.
                        Tag = False
                        Dim nt As Integer = Bar_Add_Top_Num
                        For j = 1 To nt
                            Dim mybarO As Bar_Add_Info = Bar_Add_Top_List(j)
                            If myBar.E_ENode = mybarO.G_ENode And mybarO.H_EType = 2 And mybarO.D_Loc = 1 Then
                                ' The end callout is anchored at Yt3, the end hook level. The rule
                                ' for pairing with an additional bar is the same as for the other
                                ' shapes.
                                Add_Bar_Label_2(X2 + 50, Yt3 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, mybarO.A_Label, mybarO.B_Fi, mybarO.C_Quantity, False)
                                Add_Line(X2, Yt3, X2 + 50, Yt3 + 100, LA_KHAC)
                                Tag = True
                                Exit For
                            End If
                        Next
                        If Tag = False Then
                            Add_Bar_Label(X2 + 50, Yt3 + 100, myBar.A_Label, myBar.B_Fi, myBar.C_Quantity, False)
                            Add_Line(X2, Yt3, X2 + 50, Yt3 + 100, LA_KHAC)
                        End If
                    End If
            End Select
        Next
    End Sub


End Module
