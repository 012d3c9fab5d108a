' Draws beam section annotations into an AutoCAD drawing: numbered section markers on the
' elevation, and one cross-section detail per section below it. Draw_Section_Label walks the spans
' and hands each marker to Draw_Section_Label_Ex, which places it at both the Max_Y and Min_Y
' limits held in molSYS_VAR. Draw_Section lines the sections up in a row, and Draw_Section_Ex
' builds each one: outline and dimensions first, then stirrups, bar groups, mid bars, CONKE and
' the name. Sizes come from SYS_Draw_Scale_factor and the text heights in molSYS_VAR, so these
' must be set before any call.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Math



Imports Autodesk.AutoCAD.ApplicationServices

Partial Module molDraw
#Region "DRAW MEMBER"

    ''' <summary>
    ''' Spans are 1-based. A span with A_Lenght of at least 1500 gets three markers: one past
    ''' XR_Node(iSpan - 1), one near the clear-span midpoint and one before XL_Node(iSpan). A
    ''' shorter span gets one marker. For example, with SYS_D_TextH_SM = 2.5 the markers sit 6.4
    ''' right of XR_Node(iSpan - 1), 12.5 left of the midpoint and 4.5 left of XL_Node(iSpan).
    ''' </summary>
    Public Sub Draw_Section_Label(ByVal Xo As Double, ByVal Yo As Double)
        Dim Num_Span As Integer = molSYS_VAR.Span_Num

        For iSpan = 1 To Num_Span
            If molSYS_VAR.Span_List(iSpan).A_Lenght >= 1500 Then
                Dim CL_X As Decimal
                Dim CL_N As Integer
                CL_X = Xo + XR_Node(iSpan - 1) + 2.56 * molSYS_VAR.SYS_D_TextH_SM
                CL_N = molSYS_VAR.Section_Label_List(iSpan).A_SNode

                Dim C_X As Decimal
                Dim C_N As Integer
                C_X = Xo + XR_Node(iSpan - 1) + X_ClearSpan(iSpan) / 2
                C_X = C_X - 5 * molSYS_VAR.SYS_D_TextH_SM
                C_N = molSYS_VAR.Section_Label_List(iSpan).B_MNode

                Dim CR_X As Decimal
                Dim CR_N As Integer
                CR_X = Xo + XL_Node(iSpan)
                CR_X = CR_X - 1.8 * molSYS_VAR.SYS_D_TextH_SM
                CR_N = molSYS_VAR.Section_Label_List(iSpan).C_ENode

                ' When the start, middle and end section IDs are all equal, only the left marker
                ' is drawn, so the same number is not repeated three times along one span.
                If CL_N = C_N And C_N = CR_N Then
                    Draw_Section_Label_Ex(CL_X, CL_N)
                Else
                    Draw_Section_Label_Ex(CL_X, CL_N)
                    Draw_Section_Label_Ex(C_X, C_N)
                    Draw_Section_Label_Ex(CR_X, CR_N)
                End If
            Else
                ' In a short span the single marker sits exactly at the clear-span midpoint,
                ' without the text-height shift used for the centre marker of long spans.
                Dim C_X As Decimal
                Dim C_N As Integer
                C_X = Xo + XR_Node(iSpan - 1) + X_ClearSpan(iSpan) / 2
                C_N = molSYS_VAR.Section_Label_List(iSpan).B_MNode
                Draw_Section_Label_Ex(C_X, C_N)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws the label twice, at the top limit Max_Y and at the bottom limit Min_Y. Each copy has
    ''' its text half a mid text height below the limit and a vertical tick one third of a text
    ''' height to the right, running 0.75 text height each side of the limit. With SYS_D_TextH_MID =
    ''' 3, the tick is at X + 1 from limit - 2.25 to limit + 2.25, and the text is at limit - 1.5.
    ''' </summary>
    Public Sub Draw_Section_Label_Ex(ByVal X As Decimal, ByVal Sec_ID As Integer)

        Add_Text_R_MIDText_2(X, molSYS_VAR.Max_Y - 0.5 * molSYS_VAR.SYS_D_TextH_MID, CStr(Sec_ID), "LA.TEXT.MC")
        Add_Line(X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Max_Y - 0.75 * molSYS_VAR.SYS_D_TextH_MID, X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Max_Y + 0.75 * molSYS_VAR.SYS_D_TextH_MID, "LA.MC")
        Add_Text_R_MIDText_2(X, molSYS_VAR.Min_Y - 0.5 * molSYS_VAR.SYS_D_TextH_MID, CStr(Sec_ID), "LA.TEXT.MC")
        Add_Line(X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Min_Y - 0.75 * molSYS_VAR.SYS_D_TextH_MID, X + molSYS_VAR.SYS_D_TextH_MID / 3, molSYS_VAR.Min_Y + 0.75 * molSYS_VAR.SYS_D_TextH_MID, "LA.MC")
    End Sub

    ''' <summary>
    ''' Section i is centred at Xo + (i - 1) * 2000 * scale, and every section shares the same top
    ''' line below Min_Y. With a scale of 0.5, section 3 sits 2000 to the right of Xo.
    ''' </summary>
    Public Sub Draw_Section(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Num_Section As Integer = molSYS_VAR.Section_Num

        For iSection = 1 To Num_Section
            Draw_Section_Ex(Xo + (iSection - 1) * 2000D * molSYS_VAR.SYS_Draw_Scale_factor, molSYS_VAR.Min_Y - 19.2 * molSYS_VAR.SYS_D_TextH_SM - 700, iSection)
        Next

    End Sub

    ''' <summary>
    ''' SectionID indexes Section_List directly, using the same 1-based numbering as Draw_Section.
    ''' Every drawing call gets the same Xo, Yo, which Draw_Section_Border treats as the top-centre
    ''' of the beam. The outline is drawn first and the bars are layered on top of it.
    ''' </summary>
    Public Sub Draw_Section_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal SectionID As Integer)
        Dim tSection_Serial As molSYS_TYPE.Section_Serial_Info = molSYS_VAR.Section_List(SectionID)

        Draw_Section_Border(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.B_Slab, molSYS_VAR.General_Info.E_Axis_Label)
        Draw_Section_Stirrup(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.D_Stirrup, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_I_Top(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_M_Top(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_K_Top(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_K3_Top(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_T_Top(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_I_Bottom(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_M_Bottom(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_K_Bottom(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Bar_K3_Bottom(Xo, Yo, tSection_Serial.A_Section, tSection_Serial.C_Bar, tSection_Serial.G_BarCapacity_ID)

        Draw_Section_Bar_Typical_Mid(Xo, Yo, SectionID)

        Draw_Section_CONKE(Xo, Yo, tSection_Serial, tSection_Serial.G_BarCapacity_ID)
        Draw_Section_Name(Xo, Yo, tSection_Serial.A_Section, SectionID)
    End Sub


    ''' <summary>
    ''' The beam spans Ax..Bx horizontally, centred on Xo, and runs from Yo down to Yo - H_draw.
    ''' Slab stubs, the axis line with its dimensions, the height dimensions and a surrounding frame
    ''' are all placed from these values.
    ''' </summary>
    Public Sub Draw_Section_Border(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tSlab As molSYS_TYPE.Slab_Serial_Info, ByVal tAxis_Label As molSYS_TYPE.Axis_Label_Info)
        Dim B_draw As Decimal = tSection.A_B * molSYS_VAR.SYS_Draw_Scale_factor
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_vendor.example", "Bdam", tSection.A_B)
        Dim H_draw As Decimal = tSection.B_H * molSYS_VAR.SYS_Draw_Scale_factor
        Dim Dx_draw As Decimal = tSection.C_Dx * molSYS_VAR.SYS_Draw_Scale_factor
        Dim yd As Decimal = 700 * molSYS_VAR.SYS_Draw_Scale_factor
        Dim xd As Decimal = 2000 * molSYS_VAR.SYS_Draw_Scale_factor
        ' The frame height is 2800 scaled units, or 1800 plus the drawn height when that is
        ' larger. At scale 1 with H = 1200 this gives Max(2800, 3000) = 3000.
        Dim SH As Decimal = Max(2800 * molSYS_VAR.SYS_Draw_Scale_factor, 1800 + H_draw)


        Dim Ax As Decimal = Xo - B_draw / 2
        Dim Bx As Decimal = Xo + B_draw / 2
        ' ADx and BDx mark where the slab stubs end, a short distance outside the left and right
        ' faces.
        Dim ADx As Decimal = Ax - molSYS_VAR.SYS_D_TextH_SM / 1.25
        Dim BDx As Decimal = Bx + molSYS_VAR.SYS_D_TextH_SM / 1.25
        ' The axis line sits C_Dx (scaled) to the right of the left face, so it can fall inside or
        ' outside the beam.
        Dim Cx As Decimal = Ax + Dx_draw
        Dim Ay As Decimal = Yo
        Dim By As Decimal = Yo - H_draw
        ' On each side, the slab top lies C_Cf below the beam top, and the slab underside lies a
        ' further B_Hf below that.
        Dim AFy As Decimal = Ay - tSlab.A_Left.C_Cf * molSYS_VAR.SYS_Draw_Scale_factor
        Dim ASy As Decimal = AFy - tSlab.A_Left.B_Hf * molSYS_VAR.SYS_Draw_Scale_factor
        Dim BFy As Decimal = Ay - tSlab.B_Right.C_Cf * molSYS_VAR.SYS_Draw_Scale_factor
        Dim BSy As Decimal = BFy - tSlab.B_Right.B_Hf * molSYS_VAR.SYS_Draw_Scale_factor
        ' The axis line runs from 2.7 small text heights above the beam top down to 4.2 below its
        ' bottom. The dimension rows hang from min_y.
        Dim max_y As Decimal = Ay + 1.5 * 1.8 * molSYS_VAR.SYS_D_TextH_SM
        Dim min_y As Decimal = By - 4.2 * molSYS_VAR.SYS_D_TextH_SM

        '' Draw Section
        Add_Line(Ax, Ay, Bx, Ay, "LA.BT")
        Add_Line(Ax, By, Bx, By, "LA.BT")

        ' With a slab on this side, the face line is drawn only above the slab top and below the
        ' slab underside. Short stubs and a break line at ADx show the cut slab; without a slab,
        ' the face is one full line.
        If tSlab.A_Left.A_Enable Then
            Add_Line(Ax, Ay, Ax, AFy, "LA.BT")
            Add_Line(Ax, AFy, ADx, AFy, "LA.BT")

            Add_Line(Ax, By, Ax, ASy, "LA.BT")
            Add_Line(Ax, ASy, ADx, ASy, "LA.BT")
            Add_BreakLineY(ADx, AFy, ASy)
        Else
            Add_Line(Ax, Ay, Ax, By, "LA.BT")
        End If

        If tSlab.B_Right.A_Enable Then
            Add_Line(Bx, Ay, Bx, BFy, "LA.BT")
            Add_Line(Bx, BFy, BDx, BFy, "LA.BT")

            Add_Line(Bx, By, Bx, BSy, "LA.BT")
            Add_Line(Bx, BSy, BDx, BSy, "LA.BT")
            Add_BreakLineY(BDx, BFy, BSy)
        Else
            Add_Line(Bx, Ay, Bx, By, "LA.BT")
        End If

        Add_Line(Cx, max_y, Cx, min_y, "LA.TRUC")
        ' If the axis lies strictly between the faces, two part dimensions and an overall width
        ' row one dimension foot further down are drawn, and the bubble drops two feet. If the
        ' axis lies outside, one offset dimension from the nearer face shares the row with the
        ' overall width. If the axis lies exactly on a face, only the overall width is drawn.
        If Ax < Cx And Bx > Cx Then
            Add_DimX_SUB(Ax, Cx, min_y, -molSYS_VAR.SYS_D_DimFoot1)
            Add_DimX_SUB(Bx, Cx, min_y, -molSYS_VAR.SYS_D_DimFoot1)
            Add_DimX_SUB(Ax, Bx, min_y, -2 * molSYS_VAR.SYS_D_DimFoot1)
            Add_Axis_Bubble(Cx, min_y - 2 * molSYS_VAR.SYS_D_DimFoot1 - 0.64 * molSYS_VAR.SYS_D_TextH_SM - molSYS_VAR.SYS_D_TextH_MID, tAxis_Label, True)
        Else
            If Ax > Cx Then
                Add_DimX_SUB(Ax, Cx, min_y, -molSYS_VAR.SYS_D_DimFoot1)
            ElseIf Bx < Cx Then
                Add_DimX_SUB(Bx, Cx, min_y, -molSYS_VAR.SYS_D_DimFoot1)
            End If


            Add_DimX_SUB(Ax, Bx, min_y, -molSYS_VAR.SYS_D_DimFoot1)
            Add_Axis_Bubble(Cx, min_y - molSYS_VAR.SYS_D_DimFoot1 - 0.64 * molSYS_VAR.SYS_D_TextH_SM - molSYS_VAR.SYS_D_TextH_MID, tAxis_Label, False)
        End If

        ''Add dimention Y
        Dim Num_In_Lenght As Integer = Return_Bar_Mid_Typical_Num(H_draw / molSYS_VAR.SYS_Draw_Scale_factor)
        Dim Num_effective_Mid_Bar As Integer = Int(Num_In_Lenght / 2)
        ' iTempBar_po is 1 for an odd bar count and 0 for an even one. It decides whether a bar
        ' sits on the mid-height line.
        Dim iTempBar_po As Integer = Num_In_Lenght - 2 * Num_effective_Mid_Bar
        Dim DS As Decimal = Round_10_Lower(H_draw / (Num_In_Lenght + 1))
        ' When there are no mid bars, only the full-height dimension is drawn.
        If Num_In_Lenght = 0 Then
            Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, Ay, By, molSYS_VAR.SYS_D_DimFoot2)
        Else
            Dim dimoutDY As Decimal = (Ay + By) / 2

            ' For an odd count, chains step out by DS from the mid-height line in both directions.
            ' Closing pieces then reach each face. With H = 600 and DS = 150, the pieces are mid
            ' ±150, then 150 more to each face.
            If iTempBar_po = 1 Then
                For i As Integer = 1 To Num_effective_Mid_Bar
                    Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, dimoutDY + (i - 1) * DS, dimoutDY + (i) * DS, molSYS_VAR.SYS_D_DimFoot2)
                    Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, dimoutDY - (i - 1) * DS, dimoutDY - (i) * DS, molSYS_VAR.SYS_D_DimFoot2)
                Next

                Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, Ay, dimoutDY + (Num_effective_Mid_Bar) * DS, molSYS_VAR.SYS_D_DimFoot2)
                Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, By, dimoutDY - (Num_effective_Mid_Bar) * DS, molSYS_VAR.SYS_D_DimFoot2)
            Else
                ' For an even count, the central piece spans half a DS each side of mid-height.
                ' The loop starts at 2 because that first pair is already covered. With a count of
                ' 2, the loop does not run and only the faces are closed.
                Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, dimoutDY - 0.5 * DS, dimoutDY + 0.5 * DS, molSYS_VAR.SYS_D_DimFoot2)
                For i As Integer = 2 To Num_effective_Mid_Bar
                    Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, dimoutDY + (i - 1.5) * DS, dimoutDY + (i - 0.5) * DS, molSYS_VAR.SYS_D_DimFoot2)
                    Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, dimoutDY - (i - 1.5) * DS, dimoutDY - (i - 0.5) * DS, molSYS_VAR.SYS_D_DimFoot2)
                Next
                Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, Ay, dimoutDY + (Num_effective_Mid_Bar - 0.5) * DS, molSYS_VAR.SYS_D_DimFoot2)
                Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, By, dimoutDY - (Num_effective_Mid_Bar - 0.5) * DS, molSYS_VAR.SYS_D_DimFoot2)
            End If
            ' The overall height is dimensioned one extra dimension foot out, so it sits beyond
            ' the chained row.
            Add_DimY_SUB(BDx + 0.8 * molSYS_VAR.SYS_D_TextH_SM, Ay, By, molSYS_VAR.SYS_D_DimFoot2 + molSYS_VAR.SYS_D_DimFoot1)
        End If

        ' This is the rectangular frame around the section: xd wide, from yd above Yo down through
        ' SH. The first point is repeated to close it. At scale 1 it is 2000 wide with its top at
        ' Yo + 700.
        Dim Section_polyline As New ArrayList
        Section_polyline.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo - xd / 2, Yo + yd))
        Section_polyline.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + xd / 2, Yo + yd))
        Section_polyline.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + xd / 2, Yo + yd - SH))
        Section_polyline.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo - xd / 2, Yo + yd - SH))
        Section_polyline.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo - xd / 2, Yo + yd))
        Add_PLine(Section_polyline, "LA.KHAC")
    End Sub


#End Region


End Module
