' Draws beam reinforcement details into the drawing through the module's shared helpers:
' Add_PLine, Add_Line, Add_Stick, Add_Bar_Label and Add_DimX. Each routine takes a drawing origin
' (Xo, Yo) and adds it to coordinates stored in module-level lists, so the same data can be placed
' anywhere. Draw_Hungbar turns each entry of Hungbar_List into a bent polyline with a labelled
' leader. Draw_Bar_Typical_Mid spreads several horizontal web bars evenly about the mid-height of
' a span's section and labels and dimensions both ends. Draw_End_Steel_Note only dispatches to
' four node-note routines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry



Partial Module molDraw

#Region " -----HAM VE WEB BES "

    ''' <summary>
    ''' Entries are read at indices 1 through Hungbar_Num, so the list is used one-based.
    ''' </summary>
    Public Sub Draw_Hungbar(ByVal Xo As Double, ByVal Yo As Double)
        Dim i As Integer
        Dim n As Integer = Hungbar_Num
        For i = 1 To n
            Dim pLst As New ArrayList
            Dim p2d As New Point2d
            Dim x, y, w As Decimal
            Dim LP As Bar_Main_Info = Hungbar_List(i)
            '----toa do nut thep
            w = LP.F_Shape.J_L2 - 2.8 * SYS_Bar_Ao1
            ' The six points run from the end of the left horizontal leg, down the left slope to
            ' the flat bottom of length I_L1 at D_Y1, then up the right slope and out along the
            ' right leg.
            x = Xo + LP.F_Shape.B_X1 - w / 2D - SYS_Hungbar_Leg : y = Yo + LP.F_Shape.D_Y1 + w
            p2d = New Point2d(x, y)
            pLst.Add(p2d)
            x = Xo + LP.F_Shape.B_X1 - w / 2D : y = Yo + LP.F_Shape.D_Y1 + w
            p2d = New Point2d(x, y)
            pLst.Add(p2d)
            x = Xo + LP.F_Shape.B_X1 : y = Yo + LP.F_Shape.D_Y1
            p2d = New Point2d(x, y)
            pLst.Add(p2d)
            x = Xo + LP.F_Shape.B_X1 + LP.F_Shape.I_L1 : y = Yo + LP.F_Shape.D_Y1
            p2d = New Point2d(x, y)
            pLst.Add(p2d)
            x = Xo + LP.F_Shape.B_X1 + LP.F_Shape.I_L1 + w / 2D : y = Yo + LP.F_Shape.D_Y1 + w
            p2d = New Point2d(x, y)
            pLst.Add(p2d)
            x = Xo + LP.F_Shape.B_X1 + LP.F_Shape.I_L1 + w / 2D + SYS_Hungbar_Leg : y = Yo + LP.F_Shape.D_Y1 + w
            p2d = New Point2d(x, y)
            pLst.Add(p2d)

            ' All six points form one polyline on layer LA.TD, so the bar is a single entity.
            Add_PLine(pLst, "LA.TD")
            '---ve GHI CHU-----
            x = Xo + LP.F_Shape.B_X1 - w / 3D / 2D : y = Yo + LP.F_Shape.D_Y1 - 2.4 * SYS_Bar_Ao1 - SYS_DB_H6
            Add_Bar_Label(x, y, LP.A_Label, LP.B_Fi, LP.C_Quantity)
            ' Worked check with w = 300: x is 50 left of B_X1, and the slope drops 2 units per
            ' unit of run, giving 100 = w/3 above D_Y1, which is where the leader ends.
            Add_Line(x, y, x, Yo + LP.F_Shape.D_Y1 + w / 3D, "LA.KHAC")
            Add_Stick(x, Yo + LP.F_Shape.D_Y1 + w / 3D)
        Next
    End Sub

    Public Sub Draw_Bar_Typical_Mid(ByVal Xo, ByVal Yo)
        Dim i, jj As Integer
        Dim n As Integer = Bar_Typical_Mid_Num
        For i = 1 To n
            Dim LP As Bar_Typical_Mid_Info = Bar_Typical_Mid_List(i)
            Dim sNode, eNode As Integer
            sNode = LP.D_SNode : eNode = LP.E_ENode
            ' The section is taken from Span_List(sNode + 1), the span that starts at sNode.
            Dim hDam As Decimal = Span_List(sNode + 1).B_Section.B_H
            Dim yT As Decimal = Yo + Span_List(sNode + 1).B_Section.D_Dy
            Dim yM As Decimal = yT - hDam
            ' yB is the mid-height of the section, the axis that the layers are mirrored about.
            Dim yB As Decimal = (yT + yM) / 2D
            '---- so lop thep tren mot node
            Dim nL As Integer = LP.C_Layer_Quantity
            '---- kiem tra so nguyen thep phai la chan so
            Dim n1 As Integer = Int(nL / 2)
            ' n1 is the number of symmetric pairs and n2 is 1 when nL is odd, e.g. nL = 5 gives n1
            ' = 2 and n2 = 1.
            Dim n2 As Integer = nL - 2 * n1
            ' The spacing is hDam divided into nL + 1 gaps, passed through Round_10_Lower before
            ' use.
            Dim dDg As Decimal = Round_10_Lower(hDam / (nL + 1))
            Dim y As Decimal
            Dim x1 As Decimal = Xo + LP.F_Shape.B_X1
            Dim x2 As Decimal = Xo + LP.F_Shape.C_X2
            '---ve cac lop thep qua goi
            If n2 = 1 Then
                y = yB
                Add_Line(LP.F_Shape.B_X1 + Xo, y, LP.F_Shape.C_X2 + Xo, y, "LA.TC")
                Add_Stick(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, y)
                Add_Stick(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, y)
                For jj = 1 To n1
                    y = yB + dDg * jj : Add_Line(LP.F_Shape.B_X1 + Xo, y, LP.F_Shape.C_X2 + Xo, y, "LA.TC")
                    Add_Stick(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, y)
                    Add_Stick(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, y)
                    y = yB - dDg * jj : Add_Line(LP.F_Shape.B_X1 + Xo, y, LP.F_Shape.C_X2 + Xo, y, "LA.TC")
                    Add_Stick(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, y)
                    Add_Stick(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, y)
                Next
                ' The quantity shown is nL * 2, and the labels are placed above the section top by
                ' SYS_DB_H5, one just inside each node.
                Add_Bar_Label(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, LP.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, nL * 2)
                ' The leader rises from the lowest bar, yB - dDg·n1, to the label, so it crosses
                ' every layer.
                Add_Line(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, yB - dDg * n1, Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, "LA.KHAC")
                Add_Bar_Label(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, LP.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, nL * 2, True)
                Add_Line(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, yB - dDg * n1, Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, "LA.KHAC")
                ' Both dimensions run SYS_Bar_Typical_Mid_Len inward from the bar ends and sit 0.8
                ' text heights below the lowest bar.
                Add_DimX(x1, x1 + SYS_Bar_Typical_Mid_Len, yB - dDg * n1 - 0.8 * SYS_D_TextH_SM, -SYS_D_DimFoot2)
                Add_DimX(x2, x2 - SYS_Bar_Typical_Mid_Len, yB - dDg * n1 - 0.8 * SYS_D_TextH_SM, -SYS_D_DimFoot2)
            Else
                ' For even nL no bar lies on yB; pairs sit at yB ± dDg·(jj - 0.5), e.g. nL = 4
                ' gives yB ± 0.5dDg and yB ± 1.5dDg. With nL = 0 no bars are drawn, but the
                ' labels, leaders and dimensions below still are.
                For jj = 1 To n1
                    y = yB + dDg * (jj - 0.5) : Add_Line(LP.F_Shape.B_X1 + Xo, y, LP.F_Shape.C_X2 + Xo, y, "LA.TC")
                    Add_Stick(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, y)
                    Add_Stick(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, y)
                    y = yB - dDg * (jj - 0.5) : Add_Line(LP.F_Shape.B_X1 + Xo, y, LP.F_Shape.C_X2 + Xo, y, "LA.TC")
                    Add_Stick(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, y)
                    Add_Stick(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, y)
                Next
                Add_Bar_Label(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, LP.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, nL * 2)
                Add_Line(Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, yB - dDg * (n1 - 0.5), Xo + XR_Node(sNode) + 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, "LA.KHAC")
                Add_Bar_Label(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, LP.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, nL * 2, True)
                Add_Line(Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, yB - dDg * (n1 - 0.5), Xo + XL_Node(eNode) - 4D * SYS_D_TextH_SM, Yo + Span_List(sNode + 1).B_Section.D_Dy + SYS_DB_H5, "LA.KHAC")
                Add_DimX(x1, x1 + SYS_Bar_Typical_Mid_Len, yB - dDg * (n1 - 0.5) - 0.8 * SYS_D_TextH_SM, -SYS_D_DimFoot2)
                Add_DimX(x2, x2 - SYS_Bar_Typical_Mid_Len, yB - dDg * (n1 - 0.5) - 0.8 * SYS_D_TextH_SM, -SYS_D_DimFoot2)
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' The four notes are drawn with the same origin, in this order: start-node bottom and top,
    ''' then end-node bottom and top.
    ''' </summary>
    Public Sub Draw_End_Steel_Note(ByVal Xo, ByVal Yo)
        Draw_End_Steel_Note_SNode_Bottom(Xo, Yo)
        Draw_End_Steel_Note_SNode_Top(Xo, Yo)
        Draw_End_Steel_Note_ENode_Bottom(Xo, Yo)
        Draw_End_Steel_Note_ENode_Top(Xo, Yo)
    End Sub

End Module
