' Draws every main bottom bar of a beam drawing and labels its ends. For each bar, the drawing
' origin is added to its stored shape coordinates, and the shape type selects a straight, one-hook
' or two-hook drawing routine. That routine receives a tagged line object. Each labelled end then
' searches the additional bottom bar list for a bar sharing that node. A match gives a combined
' label, and no match gives a single label. Both are tied to the bar end by a short leader line.
Imports System.Math
Imports sxcad.molSYS_VAR
Imports sxcad.molSYS_TYPE
Imports sxcad.molDraw_ORG
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Partial Module molDraw
#Region "BAR"
    ''' <summary>
    ''' Reads the shared globals Bar_Main_Bottom_List/Num, Bar_Add_Bottom_List/Num, Span_Num and
    ''' General_Info. Xo and Yo shift every stored shape coordinate into drawing space.
    ''' </summary>
    Public Sub Draw_Bar_Main_Bottom(ByVal Xo As Double, ByVal Yo As Double)
        Dim i As Integer
        Dim j As Integer
        Dim Bar_Label As String
        Dim tmp1 As Boolean
        Dim bAdd As Bar_Add_Info
        ' The lists are walked from index 1. A count of zero draws nothing.
        For i = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(i)
                ' The key is built from the two-digit quantity, the two-digit diameter and the
                ' label. For example, quantity 3, diameter 16 and label "A" give "0316A". Values
                ' of 100 or more take more than two digits.
                Bar_Label = .C_Quantity.ToString("00") & .B_Fi.ToString("00") & .A_Label
                ' The Double origin plus shape offsets is stored as Decimal. For example, Xo =
                ' 1000 and B_X1 = 200 give xa = 1200.
                Dim xa As Decimal = Xo + .F_Shape.B_X1
                Dim xb As Decimal = Xo + .F_Shape.C_X2
                Dim ya As Decimal = Yo + .F_Shape.D_Y1
                Dim yb As Decimal = Yo + .F_Shape.E_Y2
                ' ytbb, like yb, is converted to a height relative to ya before it is passed to
                ' the hook routines. These two values also set where end labels sit for the hooked
                ' shapes.
                Dim ytbb As Decimal = Yo + .F_Shape.F_Y3
                ' Shape types other than 1, 2 or 3 match no case, so that bar is skipped without
                ' drawing or labels.
                Select Case .F_Shape.A_Type
                    Case 1
                        ' The tagged line is created before the drawing routine and is passed to
                        ' it as its last argument. Its span uses the full xa to xb width for the
                        ' straight bar.
                        Dim xda As Object = Get_Line_With_XData_And_Key(xa, ya, xb, ya, LA_TC, Bar_Label, 21)
                        ' The two leading zeros, the "B" code and the fixed key string are passed
                        ' unchanged. The general label is trimmed before use.
                        Call THEP_THANG_DAM(0, 0, xa, ya, xb, ya, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, .A_Label, .B_Fi, .C_Quantity, "MIVELIA.MBD.TCT.MB", xda)
                        tmp1 = False
                        ' A start node of 0 skips the start label. The flag is still reset so the
                        ' end search starts clean.
                        If .D_SNode = 0 Then GoTo tt1
                        ' For a straight bar, the match also requires the additional bar's start
                        ' type to be 2. The hooked cases below only check node and D_Loc.
                        For j = 1 To Bar_Add_Bottom_Num
                            bAdd = Bar_Add_Bottom_List(j)
                            ' Only the first matching additional bar is used, because Exit For
                            ' stops the search. Later duplicates for the same node are ignored.
                            If .D_SNode = bAdd.E_SNode And bAdd.D_Loc = 1 And bAdd.F_SType = 2 Then
                                Add_Bar_Label_2(xa - 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 1)
                                Add_Line(xa, ya, xa - 50, ya - 100, LA_KHAC)
                                tmp1 = True
                                Exit For
                            End If
                        Next
                        ' No matching additional bar gives a single-bar label. The label point is
                        ' placed 50 units left of and 100 units below the bar start. The trailing
                        ' 1 marks the start side.
                        If tmp1 = False Then
                            Add_Bar_Label(xa - 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, 1)
                            Add_Line(xa, ya, xa - 50, ya - 100, LA_KHAC)
                        End If
tt1:
                        ' The last node of the span gets no end label.
                        If .E_ENode = Span_Num Then GoTo tt2
                        tmp1 = False
                        For j = 1 To Bar_Add_Bottom_Num
                            bAdd = Bar_Add_Bottom_List(j)
                            If .E_ENode = bAdd.G_ENode And bAdd.D_Loc = 1 And bAdd.H_EType = 2 Then
                                ' At the end side, the label moves 50 units right of xb instead of
                                ' left. The trailing 0 marks the end side.
                                Add_Bar_Label_2(xb + 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 0)
                                Add_Line(xb, ya, xb + 50, ya - 100, LA_KHAC)
                                tmp1 = True
                                Exit For
                            End If
                        Next
                        If tmp1 = False Then
                            Add_Bar_Label(xb + 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, 0)
                            Add_Line(xb, ya, xb + 50, ya - 100, LA_KHAC)
                        End If
tt2:
                    Case 2
                        ' An I_L1 of 0 selects the "TR" variant, whose hook is at xb. Any other
                        ' value selects "TL", with the hook at xa.
                        If .F_Shape.I_L1 = 0 Then
                            ' The tagged line stops SYS_Bar_Ao1 short of xb, on the hooked side.
                            ' The drawing routine still gets the full xa to xb span.
                            Dim xdb As Object = Get_Line_With_XData_And_Key(xa, ya, xb - SYS_Bar_Ao1, ya, LA_TC, Bar_Label, 21)
                            ' ytbb - ya is the hook height relative to the bar line.
                            Call THEP_1_MOC_DAM(0, 0, xa, ya, xb, ya, ytbb - ya, "TR", General_Info.A_Label.Trim(), General_Info.C_Quantity, .A_Label, .B_Fi, .C_Quantity, "MIVELIA.MBD.TCT.MB", xdb)
                            tmp1 = False
                            If .D_SNode = 0 Then GoTo tt3
                            For j = 1 To Bar_Add_Bottom_Num
                                bAdd = Bar_Add_Bottom_List(j)
                                ' Hooked bars match an additional bar by node and D_Loc = 1 only.
                                If .D_SNode = bAdd.E_SNode And bAdd.D_Loc = 1 Then
                                    Add_Bar_Label_2(xa - 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 1)
                                    Add_Line(xa, ya, xa - 50, ya - 100, LA_KHAC)
                                    tmp1 = True
                                    Exit For
                                End If
                            Next
                            If tmp1 = False Then
                                Add_Bar_Label(xa - 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, 1)
                                Add_Line(xa, ya, xa - 50, ya - 100, LA_KHAC)
                            End If
tt3:
                            If .E_ENode = Span_Num Then GoTo tt4
                            tmp1 = False
                            For j = 1 To Bar_Add_Bottom_Num
                                bAdd = Bar_Add_Bottom_List(j)
                                If .E_ENode = bAdd.G_ENode And bAdd.D_Loc = 1 Then
                                    ' The end label and its leader start from ytbb rather than ya,
                                    ' so they attach at the hooked end's height.
                                    Add_Bar_Label_2(xb + 50, ytbb - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 0)
                                    Add_Line(xb, ytbb, xb + 50, ytbb - 100, LA_KHAC)
                                    tmp1 = True
                                    Exit For
                                End If
                            Next
                            If tmp1 = False Then
                                Add_Bar_Label(xb + 50, ytbb - 100, .A_Label, .B_Fi, .C_Quantity, 0)
                                Add_Line(xb, ytbb, xb + 50, ytbb - 100, LA_KHAC)
                            End If
                        Else
                            ' In the left-hook variant, the tagged line starts SYS_Bar_Ao1 after
                            ' xa. The height passed is yb - ya, and the start label below anchors
                            ' at yb.
                            Dim xdc As Object = Get_Line_With_XData_And_Key(xa + SYS_Bar_Ao1, ya, xb, ya, LA_TC, Bar_Label, 21)
                            ' "TL" is the only difference in the mode code from the right-hook
                            ' call above. The height argument also changes, from ytbb to yb.
                            Call THEP_1_MOC_DAM(0, 0, xa, ya, xb, ya, yb - ya, "TL", General_Info.A_Label.Trim(), General_Info.C_Quantity, .A_Label, .B_Fi, .C_Quantity, "MIVELIA.MBD.TCT.MB", xdc)
                            tmp1 = False
                            If .D_SNode = 0 Then GoTo tt5
                            For j = 1 To Bar_Add_Bottom_Num
                                bAdd = Bar_Add_Bottom_List(j)
                                If .D_SNode = bAdd.E_SNode And bAdd.D_Loc = 1 Then
                                    Add_Bar_Label_2(xa - 50, yb - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 1)
                                    Add_Line(xa, yb, xa - 50, yb - 100, LA_KHAC)
                                    tmp1 = True
                                    Exit For
                                End If
                            Next
                            If tmp1 = False Then
                                Add_Bar_Label(xa - 50, yb - 100, .A_Label, .B_Fi, .C_Quantity, 1)
                                Add_Line(xa, yb, xa - 50, yb - 100, LA_KHAC)
                            End If
tt5:
                            ' This jumps straight to tt4, past the rest of the If block, so a
                            ' last-node bar leaves Case 2 without an end label.
                            If .E_ENode = Span_Num Then GoTo tt4
                            tmp1 = False
                            For j = 1 To Bar_Add_Bottom_Num
                                bAdd = Bar_Add_Bottom_List(j)
                                If .E_ENode = bAdd.G_ENode And bAdd.D_Loc = 1 Then
                                    Add_Bar_Label_2(xb + 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 0)
                                    Add_Line(xb, ya, xb + 50, ya - 100, LA_KHAC)
                                    tmp1 = True
                                    Exit For
                                End If
                            Next
                            If tmp1 = False Then
                                Add_Bar_Label(xb + 50, ya - 100, .A_Label, .B_Fi, .C_Quantity, 0)
                                Add_Line(xb, ya, xb + 50, ya - 100, LA_KHAC)
                            End If
                        End If
tt4:
                    ' The two-hook case combines both offsets. The start uses yb and the end uses
                    ' ytbb.
                    Case 3
                        ' The tagged line is trimmed by SYS_Bar_Ao1 at both ends. For example,
                        ' with xa = 1200, xb = 5200 and SYS_Bar_Ao1 = 100, it runs from 1300 to
                        ' 5100.
                        Dim xdf As Object = Get_Line_With_XData_And_Key(xa + SYS_Bar_Ao1, ya, xb - SYS_Bar_Ao1, ya, LA_TC, Bar_Label, 21)
                        ' Both relative heights are passed, yb - ya then ytbb - ya, along with
                        ' mode "T" and the LA_TC() value.
                        Call THEP_2_MOC_DAM(0, 0, xa, ya, xb, ya, yb - ya, ytbb - ya, "T", LA_TC(), General_Info.A_Label.Trim(), General_Info.C_Quantity, .A_Label, .B_Fi, .C_Quantity, "MIVELIA.MBD.TCT.MB", xdf)
                        tmp1 = False
                        If .D_SNode = 0 Then GoTo tt6
                        For j = 1 To Bar_Add_Bottom_Num
                            bAdd = Bar_Add_Bottom_List(j)
                            If .D_SNode = bAdd.E_SNode And bAdd.D_Loc = 1 Then
                                Add_Bar_Label_2(xa - 50, yb - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 1)
                                Add_Line(xa, yb, xa - 50, yb - 100, LA_KHAC)
                                tmp1 = True
                                Exit For
                            End If
                        Next
                        If tmp1 = False Then
                            Add_Bar_Label(xa - 50, yb - 100, .A_Label, .B_Fi, .C_Quantity, 1)
                            Add_Line(xa, yb, xa - 50, yb - 100, LA_KHAC)
                        End If
tt6:
                        ' As in the other cases, the end label is skipped when the bar ends at
                        ' Span_Num. Both the start and end searches scan the whole additional list
                        ' for each bar.
                        If .E_ENode = Span_Num Then GoTo tt7
                        tmp1 = False
                        For j = 1 To Bar_Add_Bottom_Num
                            bAdd = Bar_Add_Bottom_List(j)
                            If .E_ENode = bAdd.G_ENode And bAdd.D_Loc = 1 Then
                                Add_Bar_Label_2(xb + 50, ytbb - 100, .A_Label, .B_Fi, .C_Quantity, bAdd.A_Label, bAdd.B_Fi, bAdd.C_Quantity, 0)
                                Add_Line(xb, ytbb, xb + 50, ytbb - 100, LA_KHAC)
                                tmp1 = True
                                Exit For
                            End If
                        Next
                        If tmp1 = False Then
                            Add_Bar_Label(xb + 50, ytbb - 100, .A_Label, .B_Fi, .C_Quantity, 0)
                            Add_Line(xb, ytbb, xb + 50, ytbb - 100, LA_KHAC)
                        End If
tt7:
                End Select
            End With
        Next
    End Sub
#End Region

End Module
