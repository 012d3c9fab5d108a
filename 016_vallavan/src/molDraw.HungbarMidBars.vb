' Draws beam reinforcement details through AutoCAD geometry helpers. Bent hung bars are drawn as
' six-point polylines, each with a labelled leader. Typical mid bars are drawn as straight rows
' spread symmetrically about the section's mid-height, with end sticks, labels, leader lines and
' length dimensions. Both routines read module-level lists indexed from 1 and offset every
' coordinate by the origin Xo, Yo. Draw_End_Steel_Note only runs four node-note routines in a
' fixed order.
Imports System.Math
Partial Module molDraw
	''' <summary>
	''' Each bar's points are added in drawing order: left leg, left slope, flat bottom of length
	''' I_L1, right slope, right leg, then passed to Add_PLine as one polyline.
	''' </summary>
	Public Sub Draw_Hungbar(ByVal Xo As Double, ByVal Yo As Double)
		Dim So_Thanh_Hungbar As Integer = Hungbar_Num

        For J3 As Integer = 1 To So_Thanh_Hungbar
            Dim Ptr As New ArrayList
            Dim Pline As New Autodesk.AutoCAD.Geometry.Point2d
            Pline = Nothing
            Dim Bar_Info As Bar_Main_Info
            Bar_Info = Hungbar_List(J3)

            'Draw Rebar
            Dim A, B As Decimal
            Dim DoDai_Lalech As Decimal
            ' DoDai_Lalech is each slope's vertical rise and twice its horizontal run. For
            ' example, if J_L2 - 2.8 * SYS_Bar_Ao1 = 300, the left slope runs from x = B_X1 - 150
            ' at height D_Y1 + 300 down to B_X1 at D_Y1, and each leg extends SYS_Hungbar_Leg
            ' further out at the top height.
            DoDai_Lalech = (Bar_Info.F_Shape.J_L2 - 2.8 * SYS_Bar_Ao1)
            A = Xo + Bar_Info.F_Shape.B_X1 - DoDai_Lalech / 2 - SYS_Hungbar_Leg
            B = Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            A = Xo + Bar_Info.F_Shape.B_X1 - DoDai_Lalech / 2
            B = Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            A = Xo + Bar_Info.F_Shape.B_X1
            B = Yo + Bar_Info.F_Shape.D_Y1
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            A = Xo + Bar_Info.F_Shape.B_X1 + Bar_Info.F_Shape.I_L1
            B = Yo + Bar_Info.F_Shape.D_Y1
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            A = Xo + Bar_Info.F_Shape.B_X1 + Bar_Info.F_Shape.I_L1 + DoDai_Lalech / 2
            B = Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            A = Xo + Bar_Info.F_Shape.B_X1 + Bar_Info.F_Shape.I_L1 + DoDai_Lalech / 2 + SYS_Hungbar_Leg
            B = Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech
            Pline = New Autodesk.AutoCAD.Geometry.Point2d(A, B)
            Ptr.Add(Pline)
            Call Add_PLine(Ptr, LA_MC)

            'Draw Leader
            A = Xo + Bar_Info.F_Shape.B_X1 - DoDai_Lalech / 3 / 2
            B = Yo + Bar_Info.F_Shape.D_Y1 - 2.4 * SYS_Bar_Ao1 - SYS_DB_H6
            Call Add_Bar_Label(A, B, Bar_Info.A_Label, Bar_Info.B_Fi, Bar_Info.C_Quantity, False)
            Call Add_Line(A, B, A, Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech / 3, LA_KHAC)
            Call Add_Stick(A, Yo + Bar_Info.F_Shape.D_Y1 + DoDai_Lalech / 3)

        Next
    End Sub
    ''' <summary>
    ''' Each mid-bar entry takes its section depth from the span after its start node, splits the
    ''' layer count into pairs plus an optional centre row, and draws one straight bar per row
    ''' between X1 and X2.
    ''' </summary>
    Public Sub Draw_Bar_Typical_Mid(Xo, Yo)
        '-------------------------------------------------------------------------------------------
        If Bar_Typical_Mid_Num = 0 Then
            Exit Sub
        End If

        For i4 As Integer = 1 To Bar_Typical_Mid_Num
            Dim Bar_Typical_Mid As Bar_Typical_Mid_Info
            Bar_Typical_Mid = Bar_Typical_Mid_List(i4)

            Dim SP, EP As Integer
            SP = Bar_Typical_Mid.D_SNode : EP = Bar_Typical_Mid.E_ENode

            Dim H1, H2, Hmid As Decimal
            Dim So_Lop_Thep As Integer
            Dim X1, X2 As Decimal
            Dim Dap_Do_Thep As Decimal
            Dim Y1, Dd As Decimal

            ' Section data comes from Span_List(SP + 1). H1 is the section top (Yo + D_Dy), Hmid =
            ' H1 - H2 is its bottom, and Dd is the mid-height where rows are centred.
            H2 = Span_List(SP + 1).B_Section.B_H
            H1 = Yo + Span_List(SP + 1).B_Section.D_Dy
            Hmid = H1 - H2
            Dd = (H1 + Hmid) / 2

            So_Lop_Thep = Bar_Typical_Mid.C_Layer_Quantity
            ' A zero or negative layer count draws nothing for this entry and moves on to the
            ' next.
            If So_Lop_Thep <= 0 Then
                Continue For
            End If
            Dim So_Mat_Chan, So_Mat_Le As Integer
            ' So_Mat_Le is the number of rows placed in pairs above and below Dd, and So_Mat_Chan
            ' is 1 when the count is odd. For example, 5 layers give 2 pairs plus a centre row,
            ' and 4 layers give 2 pairs and no centre row.
            So_Mat_Le = Int(So_Lop_Thep / 2)
            So_Mat_Chan = So_Lop_Thep - So_Mat_Le * 2
            ' Spacing splits the depth into n + 1 gaps, then passes through Round_10_Lower.
            Dap_Do_Thep = Round_10_Lower(H2 / (So_Lop_Thep + 1))
            X1 = Xo + Bar_Typical_Mid.F_Shape.B_X1
            X2 = Xo + Bar_Typical_Mid.F_Shape.C_X2
            '-----------------------
            '1. Tinh vi tri cac thanh thep
            If So_Mat_Chan = 1 Then
                'Xac dinh vi tri thanh chan theo truc
                Y1 = Dd
                'Ve thanh thang nho nhat--------
                Call THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, "MIVELIA.MBD.TCT.MB", Nothing)
                'Ve ky hieu ngoai--------------------------------------------------------------------------------
                Call Add_Stick(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Y1)
                ' Sticks mark every row at two x positions, 4 small text heights right of the
                ' start node's right edge and 4 left of the end node's left edge. The labels and
                ' leaders below reuse these same x positions.
                Call Add_Stick(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Y1)
                '------------------------------------------------------------------------------------------------
                For j5 As Integer = 1 To So_Mat_Le
                    'Thanh ben trai thanh vien
                    Y1 = Dd + Dap_Do_Thep * j5
                    ' Odd case: besides the centre row on Dd, each j5 adds rows at Dd + spacing *
                    ' j5 and Dd - spacing * j5. With 3 layers and spacing 100, the rows are Dd, Dd
                    ' + 100 and Dd - 100. Every row passes twice the layer count as its quantity.
                    Call THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, "MIVELIA.MBD.TCT.MB", Nothing)
                    'Ve ky hieu ngoai--------------------------------------------------------------------------------
                    Call Add_Stick(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Y1)
                    Call Add_Stick(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Y1)
                    '---------------------------------------------------------------------------------------------------
                    'Thanh ben phai thanh vien
                    Y1 = Dd - Dap_Do_Thep * j5
                    Call THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, "MIVELIA.MBD.TCT.MB", Nothing)
                    'Ve ky hieu ngoai--------------------------------------------------------------------------------
                    Call Add_Stick(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Y1)
                    Call Add_Stick(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Y1)
                    '------------------------------------------------------------------------------------------------
                Next
                ' Ghi chu ngoai
                Call Add_Bar_Label(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, False)
                ' The leader rises from the lowest row, Dd - spacing * So_Mat_Le, to the label
                ' placed SYS_DB_H5 above the section top. With a single layer, So_Mat_Le is 0, so
                ' the leader starts at Dd.
                Call Add_Line(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Dd - Dap_Do_Thep * So_Mat_Le, Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, LA_KHAC)
                Call Add_Bar_Label(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, True)
                Call Add_Line(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Dd - Dap_Do_Thep * So_Mat_Le, Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, LA_KHAC)
                ' Both bar ends get a dimension of length SYS_Bar_Typical_Mid_Len, measured
                ' forward from X1 and backward from X2, placed MD_N below the lowest row.
                Call Add_DimX(X1, X1 + SYS_Bar_Typical_Mid_Len, Dd - Dap_Do_Thep * So_Mat_Le - MD_N, -1 * SYS_D_DimFoot2)
                Call Add_DimX(X2, X2 - SYS_Bar_Typical_Mid_Len, Dd - Dap_Do_Thep * So_Mat_Le - MD_N, -1 * SYS_D_DimFoot2)
            Else
                ' Even case: no row sits on Dd, and rows are offset by half-spacings. With 4
                ' layers and spacing 100, the rows are Dd ± 50 and Dd ± 150.
                For J5 As Integer = 1 To So_Mat_Le
                    'Thanh ben trai thanh vien
                    Y1 = Dd + Dap_Do_Thep * (J5 - 0.5)
                    Call THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, "MIVELIA.MBD.TCT.MB", Nothing)
                    'Ve ky hieu ngoai---------------------------------------------------------------------------------
                    Call Add_Stick(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Y1)
                    Call Add_Stick(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Y1)
                    '------------------------------------------------------------------------------------------------
                    'Thanh ben phai thanh vien
                    Y1 = Dd - Dap_Do_Thep * (J5 - 0.5)
                    Call THEP_THANG_DAM(0, 0, X1, Y1, X2, Y1, "T", General_Info.A_Label.Trim, General_Info.C_Quantity, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, "MIVELIA.MBD.TCT.MB", Nothing)
                    'Ve ky hieu ngoai-------------------------------------------------------------------------------
                    Call Add_Stick(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Y1)
                    Call Add_Stick(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Y1)
                    '----------------------------------------------------------------------------------------------
                Next
                ' Ghi chu ngoai
                Call Add_Bar_Label(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, False)
                ' The lowest row here is Dd - spacing * (So_Mat_Le - 0.5), so the leaders and the
                ' dimensions below start there instead of at a whole multiple of the spacing.
                Call Add_Line(Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Dd - Dap_Do_Thep * (So_Mat_Le - 0.5), Xo + XR_Node(SP) + 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, LA_KHAC)
                Call Add_Bar_Label(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, Bar_Typical_Mid.A_Bar_Label, SYS_Bar_Typical_Mid_Fi, So_Lop_Thep * 2, True)
                Call Add_Line(Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Dd - Dap_Do_Thep * (So_Mat_Le - 0.5), Xo + XL_Node(EP) - 4 * SYS_D_TextH_SM, Yo + Span_List(SP + 1).B_Section.D_Dy + SYS_DB_H5, LA_KHAC)
                Call Add_DimX(X1, X1 + SYS_Bar_Typical_Mid_Len, Dd - Dap_Do_Thep * (So_Mat_Le - 0.5) - MD_N, -1 * SYS_D_DimFoot2)
                Call Add_DimX(X2, X2 - SYS_Bar_Typical_Mid_Len, Dd - Dap_Do_Thep * (So_Mat_Le - 0.5) - MD_N, -1 * SYS_D_DimFoot2)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Start-node notes are drawn before end-node notes, bottom before top, all from the same
    ''' origin.
    ''' </summary>
    Public Sub Draw_End_Steel_Note(ByVal Xo, ByVal Yo)
        Call Draw_End_Steel_Note_SNode_Bottom(Xo, Yo)
        Call Draw_End_Steel_Note_SNode_Top(Xo, Yo)
        Call Draw_End_Steel_Note_ENode_Bottom(Xo, Yo)
        Call Draw_End_Steel_Note_ENode_Top(Xo, Yo)
    End Sub
End Module
