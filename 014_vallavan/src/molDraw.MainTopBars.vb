' Draws each main top reinforcing bar in Bar_Main_Top_List as line and arc geometry offset from a
' base point, then attaches labels at its ends. Draw_Bar_Main_Top reads the shared module state
' Bar_Main_Top_List and Bar_Main_Top_Num, Bar_Add_Top_List and Bar_Add_Top_Num, Span_Num and
' SYS_Bar_Ao1, so these must be filled before it is called. For each bar, the shape type selects a
' straight run, a run hooked down at one end, or a run hooked at both ends, and only the
' horizontal run carries the bar text as XData. An end label is combined with a matching
' additional top bar when one is found and is otherwise drawn alone, and each label is joined to
' the bar by a short leader.
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Module molDraw
    ''' <summary>
    ''' Xo and Yo are the drawing origin, and every shape coordinate is relative to them. Bars are
    ''' visited with a 1-based index up to Bar_Main_Top_Num, so index 0 of the list is never read,
    ''' and a count of zero or less draws nothing.
    ''' </summary>
    Public Sub Draw_Bar_Main_Top(ByVal Xo As Double, ByVal Yo As Double)
        Dim Num As Integer = Bar_Main_Top_Num
        For i As Integer = 1 To Num
            With Bar_Main_Top_List(i)
                ' TX joins quantity, B_Fi and label with no separator. For example, the values 3,
                ' 20 and T1 give "320T1". It is passed only with the horizontal segment, through
                ' Add_Line_With_XData_And_Key with the key 11.
                Dim TX As String = .C_Quantity & .B_Fi & .A_Label
                ' X1 and X2 are the run's start and end, and Y1 is its level. Y2 and Y3 are the
                ' tips of the start and end legs, and only the bent shapes use them.
                Dim X1 As Decimal = Xo + .F_Shape.B_X1
                Dim X2 As Decimal = Xo + .F_Shape.C_X2
                Dim Y1 As Decimal = Yo + .F_Shape.D_Y1
                Dim Y2 As Decimal = Yo + .F_Shape.E_Y2
                Dim Y3 As Decimal = Yo + .F_Shape.F_Y3
                ' Type 1 is a straight run, type 2 hooks one end, and type 3 hooks both ends. Any
                ' other type value draws and labels nothing for that bar.
                Select Case .F_Shape.A_Type
                    Case 1
                        Add_Line_With_XData_And_Key(X1, Y1, X2, Y1, "LA.TC", TX, 11)
                        Dim Flag As Boolean = False
                        ' A zero start node means that no start label or leader is drawn for this
                        ' bar.
                        If .D_SNode <> 0 Then
                            Dim Num1 As Integer = Bar_Add_Top_Num
                            For j As Integer = 1 To Num1
                                ' A match needs an additional top bar whose E_SNode equals this
                                ' bar's start node, with F_SType 2 and D_Loc 1. Because of Exit
                                ' For, only the first match in list order is used. All three tests
                                ' are evaluated, since And does not short-circuit.
                                If (.D_SNode = Bar_Add_Top_List(j).E_SNode And Bar_Add_Top_List(j).F_SType = 2 And Bar_Add_Top_List(j).D_Loc = 1) Then
                                    ' The label sits 50 left of and 100 above the bar start. For
                                    ' example, X1=1200 and Y1=500 give (1150, 600), and the leader
                                    ' runs from the bar start to that point. The start side passes
                                    ' True, while the end-side calls pass False.
                                    Add_Bar_Label_2(X1 - 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, True)
                                    Add_Line(X1, Y1, X1 - 50, Y1 + 100, "LA.KHAC")
                                    Flag = True
                                    Exit For
                                End If
                            Next
                            ' Flag stays False when no additional bar matched, including when
                            ' Bar_Add_Top_Num is zero, so the label shows this bar alone.
                            If Flag = False Then
                                Add_Bar_Label(X1 - 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, True)
                                Add_Line(X1, Y1, X1 - 50, Y1 + 100, "LA.KHAC")
                            End If
                        End If
                        ' No end label is drawn when the end node equals Span_Num. The end search
                        ' mirrors the start search, using G_ENode and H_EType, and places the
                        ' label 50 right of and 100 above the end.
                        If .E_ENode <> Span_Num Then
                            ' Flag must be reset here, because the start search may have left it
                            ' True, which would suppress the end label.
                            Flag = False
                            Dim Num2 As Integer = Bar_Add_Top_Num
                            For j As Integer = 1 To Num2
                                If .E_ENode = Bar_Add_Top_List(j).G_ENode And Bar_Add_Top_List(j).H_EType = 2 And Bar_Add_Top_List(j).D_Loc = 1 Then
                                    Add_Bar_Label_2(X2 + 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, False)
                                    Add_Line(X2, Y1, X2 + 50, Y1 + 100, "LA.KHAC")

                                    Flag = True
                                    Exit For
                                End If
                            Next
                            If Flag = False Then
                                Add_Bar_Label(X2 + 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, False)
                                Add_Line(X2, Y1, X2 + 50, Y1 + 100, "LA.KHAC")
                            End If
                        End If
                    Case 2
                        ' An I_L1 of zero puts the hook on the X2 side, and any other value puts
                        ' it on the X1 side.
                        If .F_Shape.I_L1 = 0 Then
                            ' The straight part stops one radius short of X2 so the arc can turn
                            ' it down. For example, X2=5200 and SYS_Bar_Ao1=30 end it at 5170.
                            Add_Line_With_XData_And_Key(X1, Y1, X2 - SYS_Bar_Ao1, Y1, "LA.TC", TX, 11)
                            ' The quarter arc is centred one radius left of and below the corner
                            ' and sweeps from 0 to 90. It joins (X2, Y1-r) to (X2-r, Y1), which
                            ' meets the end of the straight part.
                            Add_Arc(X2 - SYS_Bar_Ao1, Y1 - SYS_Bar_Ao1, SYS_Bar_Ao1, 0, 90, "LA.TC")
                            ' The leg starts where the arc ends, one radius below Y1, and runs to
                            ' Y3.
                            Add_Line(X2, Y1 - SYS_Bar_Ao1, X2, Y3, "LA.TC")
                            Dim Flag As Boolean = False
                            If .D_SNode <> 0 Then
                                Dim Num1 As Integer = Bar_Add_Top_Num
                                For j As Integer = 1 To Num1
                                    If (.D_SNode = Bar_Add_Top_List(j).E_SNode And Bar_Add_Top_List(j).F_SType = 2 And Bar_Add_Top_List(j).D_Loc = 1) Then
                                        Add_Bar_Label_2(X1 - 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, True)
                                        Add_Line(X1, Y1, X1 - 50, Y1 + 100, "LA.KHAC")
                                        Flag = True
                                        Exit For
                                    End If
                                Next
                                If Flag = False Then
                                    Add_Bar_Label(X1 - 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, True)
                                    Add_Line(X1, Y1, X1 - 50, Y1 + 100, "LA.KHAC")
                                End If
                            End If
                            If .E_ENode <> Span_Num Then
                                Flag = False
                                Dim Num2 As Integer = Bar_Add_Top_Num
                                For j As Integer = 1 To Num2
                                    If .E_ENode = Bar_Add_Top_List(j).G_ENode And Bar_Add_Top_List(j).H_EType = 2 And Bar_Add_Top_List(j).D_Loc = 1 Then
                                        ' On the hooked end, the label and leader anchor at the
                                        ' leg tip Y3 instead of Y1.
                                        Add_Bar_Label_2(X2 + 50, Y3 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, False)
                                        Add_Line(X2, Y3, X2 + 50, Y3 + 100, "LA.KHAC")
                                        Flag = True
                                        Exit For
                                    End If
                                Next
                                If Flag = False Then
                                    Add_Bar_Label(X2 + 50, Y3 + 100, .A_Label, .B_Fi, .C_Quantity, False)
                                    Add_Line(X2, Y3, X2 + 50, Y3 + 100, "LA.KHAC")
                                End If
                            End If
                        Else
                            ' The hook is on the start side. The leg runs from one radius below Y1
                            ' to Y2, the mirrored arc sweeps 90 to 180 around (X1+r, Y1-r), and
                            ' the horizontal run then starts at X1+r.
                            Add_Line(X1, Y1 - SYS_Bar_Ao1, X1, Y2, "LA.TC")
                            Add_Arc(X1 + SYS_Bar_Ao1, Y1 - SYS_Bar_Ao1, SYS_Bar_Ao1, 90, 180, "LA.TC")
                            Add_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Y1, X2, Y1, "LA.TC", TX, 11)
                            Dim Flag As Boolean = False
                            If .D_SNode <> 0 Then
                                Dim Num1 As Integer = Bar_Add_Top_Num
                                For j As Integer = 1 To Num1
                                    If (.D_SNode = Bar_Add_Top_List(j).E_SNode And Bar_Add_Top_List(j).F_SType = 2 And Bar_Add_Top_List(j).D_Loc = 1) Then
                                        ' The start label anchors at the leg tip (X1, Y2), not at
                                        ' the bar level.
                                        Add_Bar_Label_2(X1 - 50, Y2 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, True)
                                        Add_Line(X1, Y2, X1 - 50, Y2 + 100, "LA.KHAC")
                                        Flag = True
                                        Exit For
                                    End If
                                Next
                                If Flag = False Then
                                    Add_Bar_Label(X1 - 50, Y2 + 100, .A_Label, .B_Fi, .C_Quantity, True)
                                    Add_Line(X1, Y2, X1 - 50, Y2 + 100, "LA.KHAC")
                                End If
                            End If
                            If .E_ENode <> Span_Num Then
                                Flag = False
                                Dim Num2 As Integer = Bar_Add_Top_Num
                                For j As Integer = 1 To Num2
                                    If .E_ENode = Bar_Add_Top_List(j).G_ENode And Bar_Add_Top_List(j).H_EType = 2 And Bar_Add_Top_List(j).D_Loc = 1 Then
                                        ' The end side is straight in this branch, so its label
                                        ' and leader stay at Y1.
                                        Add_Bar_Label_2(X2 + 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, False)
                                        Add_Line(X2, Y1, X2 + 50, Y1 + 100, "LA.KHAC")

                                        Flag = True
                                        Exit For
                                    End If
                                Next
                                If Flag = False Then
                                    Add_Bar_Label(X2 + 50, Y1 + 100, .A_Label, .B_Fi, .C_Quantity, False)
                                    Add_Line(X2, Y1, X2 + 50, Y1 + 100, "LA.KHAC")
                                End If
                            End If
                        End If
                    ' Both ends are hooked, so the horizontal run is shortened by one radius at
                    ' each end. For example, X1=1200, X2=5200 and r=30 give a run from 1230 to
                    ' 5170.
                    Case 3
                        Add_Line(X1, Y1 - SYS_Bar_Ao1, X1, Y2, "LA.TC")
                        Add_Arc(X1 + SYS_Bar_Ao1, Y1 - SYS_Bar_Ao1, SYS_Bar_Ao1, 90, 180, "LA.TC")
                        Add_Line_With_XData_And_Key(X1 + SYS_Bar_Ao1, Y1, X2 - SYS_Bar_Ao1, Y1, "LA.TC", TX, 11)
                        Add_Arc(X2 - SYS_Bar_Ao1, Y1 - SYS_Bar_Ao1, SYS_Bar_Ao1, 0, 90, "LA.TC")
                        Add_Line(X2, Y1 - SYS_Bar_Ao1, X2, Y3, "LA.TC")
                        Dim Flag As Boolean = False
                        If .D_SNode <> 0 Then
                            Dim Num1 As Integer = Bar_Add_Top_Num
                            For j As Integer = 1 To Num1
                                If (.D_SNode = Bar_Add_Top_List(j).E_SNode And Bar_Add_Top_List(j).F_SType = 2 And Bar_Add_Top_List(j).D_Loc = 1) Then
                                    ' The start label anchors at the start leg tip Y2, matching
                                    ' the type 2 start-hook case.
                                    Add_Bar_Label_2(X1 - 50, Y2 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, True)
                                    Add_Line(X1, Y2, X1 - 50, Y2 + 100, "LA.KHAC")
                                    Flag = True
                                    Exit For
                                End If
                            Next
                            If Flag = False Then
                                Add_Bar_Label(X1 - 50, Y2 + 100, .A_Label, .B_Fi, .C_Quantity, True)
                                Add_Line(X1, Y2, X1 - 50, Y2 + 100, "LA.KHAC")
                            End If
                        End If
                        If .E_ENode <> Span_Num Then
                            Flag = False
                            Dim Num2 As Integer = Bar_Add_Top_Num
                            For j As Integer = 1 To Num2
                                If .E_ENode = Bar_Add_Top_List(j).G_ENode And Bar_Add_Top_List(j).H_EType = 2 And Bar_Add_Top_List(j).D_Loc = 1 Then
                                    ' The end label anchors at the end leg tip Y3, matching the
                                    ' type 2 end-hook case.
                                    Add_Bar_Label_2(X2 + 50, Y3 + 100, .A_Label, .B_Fi, .C_Quantity, Bar_Add_Top_List(j).A_Label, Bar_Add_Top_List(j).B_Fi, Bar_Add_Top_List(j).C_Quantity, False)
                                    Add_Line(X2, Y3, X2 + 50, Y3 + 100, "LA.KHAC")
                                    Flag = True
                                    Exit For
                                End If
                            Next
                            If Flag = False Then
                                Add_Bar_Label(X2 + 50, Y3 + 100, .A_Label, .B_Fi, .C_Quantity, False)
                                Add_Line(X2, Y3, X2 + 50, Y3 + 100, "LA.KHAC")
                            End If
                        End If
                End Select
            End With
        Next
    End Sub
End Module
