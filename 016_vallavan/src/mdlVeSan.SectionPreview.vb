' Draws a cross-section preview of a multi-span slab onto a bitmap: grid axes, slab span outlines,
' support outlines and the reinforcement inside each span. Each method converts model coordinates
' to bitmap pixels with GRAPHIC_Doi_Toa_Do_X or GRAPHIC_Doi_Toa_Do_Y, then draws with
' GRAPHIC_Add_Line_SAN or GRAPHIC_Add_SNode_SAN. The methods share the Data_Section_* lists, where
' spans run 1..Data_Section_Span_Num and supports run 0..Data_Section_Span_Num, so span i sits
' between support i-1 and support i. SYS_GRAPHIC_Select_Mode_ID picks which kind of item is
' highlighted (1 axis, 2 border, 3 span, 4 support), and SYS_GRAPHIC_Select_Object_ID picks which
' one. The span bar routine passes already-converted pixel values to the two hooked top bar
' helpers.
Option Explicit On

Partial Module mdlVeSan

    ''' <summary>
    ''' Axis lines use fixed pixel rows, 30 pixels in from the top and bottom of the bitmap, so only
    ''' X goes through the coordinate conversion.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Axis_Ex(ByRef bm As Bitmap)
        Dim X As Decimal
        Dim Y1 As Decimal = 30
        Dim Y2 As Decimal = bm.Height - 30
        For i = 1 To Data_Section_Axis_Num
            X = Data_Section_Axis_List(i).A_Toa_Do
            X = GRAPHIC_Doi_Toa_Do_X(X)
            GRAPHIC_Add_Line_SAN(bm, X, Y1, X, Y2, Pens.Blue)
            If Data_Section_Axis_List(i).C_isHaveLabel Then
                GRAPHIC_Add_Axis_Label(bm, X, bm.Height - 20, Data_Section_Axis_List(i).B_Label.Trim)
            End If
            ' The selected axis gets a second line with a 4-pixel pen drawn over its 1-pixel line;
            ' the 1-pixel line is still drawn first.
            If i = SYS_GRAPHIC_Select_Object_ID And SYS_GRAPHIC_Select_Mode_ID = 1 Then
                GRAPHIC_Add_Line_SAN(bm, X, Y1, X, Y2, New Pen(Color.Blue, 4))
            End If
        Next
        ' In mode 2 the selected item is taken from the border list rather than the axis list, so
        ' the highlight needs no loop.
        If SYS_GRAPHIC_Select_Mode_ID = 2 Then
            X = Data_Section_Border_List(SYS_GRAPHIC_Select_Object_ID).A_Toa_Do
            X = GRAPHIC_Doi_Toa_Do_X(X)
            GRAPHIC_Add_Line_SAN(bm, X, Y1, X, Y2, New Pen(Color.Lime, 4))
        End If
    End Sub
    ''' <summary>
    ''' Each span is drawn as two horizontal lines between the faces of its neighbouring supports:
    ''' the top at B_Dy and the bottom at B_Dy minus A_Thick.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Span_Ex(ByRef bm As Bitmap)
        Dim X1, X2, Y1, Y2 As Decimal
        For i = 1 To Data_Section_Span_Num
            X1 = Return_Section_Support_Right(i - 1)
            X2 = Return_Section_Support_Left(i)
            Y1 = Data_Section_Span_List(i).A_GEO.B_Dy
            Y2 = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick
            X1 = GRAPHIC_Doi_Toa_Do_X(X1)
            X2 = GRAPHIC_Doi_Toa_Do_X(X2)

            Y1 = GRAPHIC_Doi_Toa_Do_Y(Y1)
            Y2 = GRAPHIC_Doi_Toa_Do_Y(Y2)

            GRAPHIC_Add_Line_SAN(bm, X1, Y1, X2, Y1, Pens.Lime)
            GRAPHIC_Add_Line_SAN(bm, X1, Y2, X2, Y2, Pens.Lime)
            If i = SYS_GRAPHIC_Select_Object_ID And SYS_GRAPHIC_Select_Mode_ID = 3 Then
                GRAPHIC_Add_Line_SAN(bm, X1, Y1, X2, Y1, New Pen(Color.Lime, 4))
                GRAPHIC_Add_Line_SAN(bm, X1, Y2, X2, Y2, New Pen(Color.Lime, 4))
            End If
        Next
    End Sub
    Public Sub GRAPHIC_Draw_Support_Ex(ByRef bm As Bitmap)
        ' Every support reads at least one neighbouring span, so with no spans there is nothing to
        ' anchor the outline to.
        If Data_Section_Span_Num = 0 Then Exit Sub

        Dim X1, X2, Y1, Y2, YMax, YTemp1, YTemp2, Y3, Y4, YMin As Decimal
        Dim isSelect As Integer
        ' YMin is the lowest slab underside over all spans, for example min(500-200, 450-150) =
        ' 300. Every support outline then ends at the same level, YMin - 100.
        YMin = Data_Section_Span_List(1).A_GEO.B_Dy - Data_Section_Span_List(1).A_GEO.A_Thick
        For j = 2 To Data_Section_Span_Num
            If YMin > Data_Section_Span_List(j).A_GEO.B_Dy - Data_Section_Span_List(j).A_GEO.A_Thick Then
                YMin = Data_Section_Span_List(j).A_GEO.B_Dy - Data_Section_Span_List(j).A_GEO.A_Thick
            End If
        Next
        For i = 0 To Data_Section_Span_Num
            X1 = Return_Section_Support_Left(i)
            X2 = Return_Section_Support_Right(i)
            ' Case 0 has to stay ahead of Case Data_Section_Span_Num, which is at least 1 here. At
            ' the first support the left edge collapses to the top of span 1, so only the right
            ' edge leaves a gap between Y3 and Y4 where the slab enters.
            Select Case i
                Case 0
                    Y3 = Data_Section_Span_List(i + 1).A_GEO.B_Dy
                    Y4 = Data_Section_Span_List(i + 1).A_GEO.B_Dy - Data_Section_Span_List(i + 1).A_GEO.A_Thick
                    YTemp2 = Y3
                    YTemp1 = YTemp2
                    Y2 = YTemp2
                ' At the last support Y3, Y4 and YTemp2 are all set to the top of span N, so the
                ' right edge is drawn full height and only the left edge has a gap from YTemp1 to
                ' Y2.
                Case Data_Section_Span_Num
                    YTemp1 = Data_Section_Span_List(i).A_GEO.B_Dy
                    Y2 = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick

                    Y3 = YTemp1
                    Y4 = YTemp1
                    YTemp2 = YTemp1
                Case Else
                    YTemp1 = Data_Section_Span_List(i).A_GEO.B_Dy
                    Y2 = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick
                    Y3 = Data_Section_Span_List(i + 1).A_GEO.B_Dy
                    Y4 = Data_Section_Span_List(i + 1).A_GEO.B_Dy - Data_Section_Span_List(i + 1).A_GEO.A_Thick
                    ' For an interior support, the cap of the outline sits at the higher of the
                    ' two adjacent slab tops, compared in model units before conversion.
                    YTemp2 = Math.Max(YTemp1, Y3)
            End Select
            X1 = GRAPHIC_Doi_Toa_Do_X(X1)
            X2 = GRAPHIC_Doi_Toa_Do_X(X2)

            YTemp2 = GRAPHIC_Doi_Toa_Do_Y(YTemp2)
            YMax = GRAPHIC_Doi_Toa_Do_Y(YMin - 100)
            YTemp1 = GRAPHIC_Doi_Toa_Do_Y(YTemp1)
            Y2 = GRAPHIC_Doi_Toa_Do_Y(Y2)
            Y3 = GRAPHIC_Doi_Toa_Do_Y(Y3)
            Y4 = GRAPHIC_Doi_Toa_Do_Y(Y4)

            ' The selection state doubles as the pen width: 4 pixels when this support is selected
            ' in mode 4, otherwise 1.
            If i = SYS_GRAPHIC_Select_Object_ID And SYS_GRAPHIC_Select_Mode_ID = 4 Then
                isSelect = 4
            Else
                isSelect = 1
            End If
            ' At an end support whose B_Kieu_Goi_Doc_Lap flag is set, no support body is drawn,
            ' only a vertical line closing the slab edge across its thickness.
            If i = 0 And Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap Then
                GRAPHIC_Add_Line_SAN(bm, X2, Y3, X2, Y4, New Pen(Color.Lime, isSelect))
            ElseIf i = Data_Section_Span_Num And Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap Then
                GRAPHIC_Add_Line_SAN(bm, X1, YTemp1, X1, Y2, New Pen(Color.Lime, isSelect))
            Else
                ' Otherwise an open box is drawn: a top and a bottom line, and side lines broken
                ' over each slab's thickness so the slab appears to pass into the support.
                GRAPHIC_Add_Line_SAN(bm, X1, YTemp2, X2, YTemp2, New Pen(Color.Lime, isSelect))
                GRAPHIC_Add_Line_SAN(bm, X1, YMax, X2, YMax, New Pen(Color.Lime, isSelect))

                GRAPHIC_Add_Line_SAN(bm, X1, YTemp2, X1, YTemp1, New Pen(Color.Lime, isSelect))
                GRAPHIC_Add_Line_SAN(bm, X1, Y2, X1, YMax, New Pen(Color.Lime, isSelect))

                GRAPHIC_Add_Line_SAN(bm, X2, YTemp2, X2, Y3, New Pen(Color.Lime, isSelect))
                GRAPHIC_Add_Line_SAN(bm, X2, Y4, X2, YMax, New Pen(Color.Lime, isSelect))
            End If

        Next

    End Sub
    ''' <summary>
    ''' For each span this draws the bottom bar with its node row, the hooked top bars over one or
    ''' both supports, and a straight top bar. Each is chosen by that span's bar type codes.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Span_Bar_Ex(ByRef bm As Bitmap)
        Dim XStart, X1, X2, Y1, Y2, Y3, Y4, Y5, Y6, Y7, YBount, YTemp As Decimal
        Dim Number_SNode As Integer
        For i = 1 To Data_Section_Span_Num
            With Data_Section_Span_List(i)
                'Xac dinh toa do X1,X2
                X1 = Return_Section_Support_Right(i - 1)
                X2 = Return_Section_Support_Left(i)
                'Xac dinh toa do Y
                Y1 = .A_GEO.B_Dy
                Y2 = .A_GEO.B_Dy - .A_GEO.A_Thick
                ' Cover offsets here are added in model units before conversion. Type 2 puts the
                ' bar line nearer the underside (Y3 = Y2 + Ao1) with the nodes Ao2 above it; other
                ' types swap the two.
                If .B_Bar_Bottom.A_Type = 2 Then
                    Y3 = Y2 + SYS_GRAPHIC_Ao1
                    Y4 = Y3 + SYS_GRAPHIC_Ao2
                Else
                    Y4 = Y2 + SYS_GRAPHIC_Ao1
                    Y3 = Y4 + SYS_GRAPHIC_Ao2
                End If

                X1 = GRAPHIC_Doi_Toa_Do_X(X1)
                X2 = GRAPHIC_Doi_Toa_Do_X(X2)

                Y1 = GRAPHIC_Doi_Toa_Do_Y(Y1)
                Y2 = GRAPHIC_Doi_Toa_Do_Y(Y2)
                Y3 = GRAPHIC_Doi_Toa_Do_Y(Y3)
                Y4 = GRAPHIC_Doi_Toa_Do_Y(Y4)
                'Ve thep duoi
                If Data_Section_Span_List(i).B_Bar_Bottom.A_Type <> 1 Then
                    YTemp = X1
                    If Data_Section_Support_List(i - 1).B_Kieu_Goi_Doc_Lap Then
                        YTemp = X1 + 2 * SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
                    End If
                    YBount = X2
                    If Data_Section_Support_List(i).B_Kieu_Goi_Doc_Lap Then
                        YBount = X2 - 2 * SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
                    End If
                    GRAPHIC_Add_Line_SAN(bm, YTemp, Y3, YBount, Y3, Pens.Cyan)
                    'Xac dinh vi tri cac SNode
                    Y5 = Data_Section_Span_List(i).B_Bar_Bottom.C_SNode.C_A
                    ' The node count is the clear span divided by the spacing C_A, then rounded.
                    ' XStart centres the row in the clear span. For example, a clear span of 3000
                    ' with spacing 200 gives 15 nodes, starting 100 from the support face, so the
                    ' last one sits 100 from the far face.
                    Number_SNode = Math.Round(Return_Section_Nhip_Thong_Thuy(i) / Y5)
                    XStart = Return_Section_Support_Right(i - 1) + (Return_Section_Nhip_Thong_Thuy(i) - (Number_SNode - 1) * Y5) / 2
                    For j = 1 To Number_SNode
                        YTemp = (XStart + (j - 1) * Y5)
                        YTemp = GRAPHIC_Doi_Toa_Do_X(YTemp)
                        GRAPHIC_Add_SNode_SAN(bm, YTemp, Y4)
                    Next
                End If

                'Ve thep mu tai goi ben trai
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 3 Then
                    ' The hook helpers receive pixel X and Y values. The bar level is the
                    ' converted slab top plus the scaled cover Ao1, and the hook legs run down to
                    ' the converted underside Y2.
                    GRAPHIC_Draw_Span_Bar_Thep_Mu_Left_Ex(bm, X1, Y1 + SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN, Y2, .C_Bar_Top.B_BarLeft, Data_Section_Support_List(i - 1).B_Kieu_Goi_Doc_Lap)
                End If
                'Ve thep mu tai goi ben phai
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 4 Then
                    GRAPHIC_Draw_Span_Bar_Thep_Mu_Right_Ex(bm, X2, Y1 + SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN, Y2, .C_Bar_Top.C_BarRight, Data_Section_Support_List(i).B_Kieu_Goi_Doc_Lap)
                End If
                'Ve thep giua
                Dim Ao1_Scale As Decimal
                Dim Ao2_Scale As Decimal
                Ao1_Scale = SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
                Ao2_Scale = SYS_GRAPHIC_Ao2 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
                ' Type 5 is one straight top bar across the whole span, inset by a single Ao1 at
                ' independent-edge supports. Its node spacing comes from the left bar's SNode
                ' data, and its nodes are centred the same way as the bottom row.
                If .C_Bar_Top.A_Type = 5 Then
                    YTemp = X1
                    If Data_Section_Support_List(i - 1).B_Kieu_Goi_Doc_Lap Then
                        YTemp = X1 + Ao1_Scale
                    End If
                    YBount = X2
                    If Data_Section_Support_List(i).B_Kieu_Goi_Doc_Lap Then
                        YBount = X2 - Ao1_Scale
                    End If

                    GRAPHIC_Add_Line_SAN(bm, YTemp, Y1 + Ao1_Scale, YBount, Y1 + Ao1_Scale, Pens.Cyan)
                    Y5 = .C_Bar_Top.B_BarLeft.B_SNode.C_A
                    Number_SNode = Math.Round(Return_Section_Nhip_Thong_Thuy(i) / Y5)
                    XStart = Return_Section_Support_Right(i - 1) + (Return_Section_Nhip_Thong_Thuy(i) - (Number_SNode - 1) * Y5) / 2
                    For j = 1 To Number_SNode
                        YTemp = (XStart + (j - 1) * Y5)
                        YTemp = GRAPHIC_Doi_Toa_Do_X(YTemp)
                        GRAPHIC_Add_SNode_SAN(bm, YTemp, Y1 + Ao1_Scale + Ao2_Scale)
                    Next
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' X1 is the pixel face of the left support. The bar runs right for its scaled D_Lenght and
    ''' then turns down to Y2 at its far end.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Span_Bar_Thep_Mu_Left_Ex(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Bar_Info As DATA_SECTION_BAR_THEP_MU_INFO, ByVal isBienDocLap As Boolean)
        Dim YkhoangHo As Decimal = SYS_GRAPHIC_Ao2 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Dim XLenght As Decimal = Bar_Info.A_BAR.D_Lenght * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Dim XStart As Decimal = X1
        ' At an independent edge the bar starts one scaled Ao1 inside the slab edge rather than at
        ' the face itself.
        If isBienDocLap Then XStart = X1 + SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        GRAPHIC_Add_Line_SAN(bm, XStart, Y1, X1 + XLenght, Y1, Pens.Cyan)
        GRAPHIC_Add_Line_SAN(bm, X1 + XLenght, Y1, X1 + XLenght, Y2, Pens.Cyan)

        Dim Xkhoangcach As Decimal = Bar_Info.B_SNode.C_A * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        ' Nodes are counted from the bar length and spacing, and placed from the hook end back
        ' toward the support, starting Ao2 inside the hook. For example, at scale 1 with length
        ' 1000, spacing 200 and Ao2 25, there are 5 nodes at 975, 775, 575, 375 and 175 from X1.
        Dim SNode_Num As Decimal = Math.Round(XLenght / Xkhoangcach)
        For j As Integer = 1 To SNode_Num
            Dim X_Temp As Decimal = (X1 + XLenght - YkhoangHo - (j - 1) * Xkhoangcach)
            GRAPHIC_Add_SNode_SAN(bm, X_Temp, Y1 + YkhoangHo)
        Next
    End Sub
    ''' <summary>
    ''' This mirrors the left helper. X1 is the pixel face of the right support, and the bar extends
    ''' leftward to X1 - XLenght, where it turns down to Y2.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Span_Bar_Thep_Mu_Right_Ex(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Bar_Info As DATA_SECTION_BAR_THEP_MU_INFO, ByVal isBienDocLap As Boolean)
        Dim YkhoangHo As Decimal = SYS_GRAPHIC_Ao2 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Dim XLenght As Decimal = Bar_Info.A_BAR.D_Lenght * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Dim XStart As Decimal = X1
        If isBienDocLap Then XStart = X1 - SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        GRAPHIC_Add_Line_SAN(bm, XStart, Y1, X1 - XLenght, Y1, Pens.Cyan)
        GRAPHIC_Add_Line_SAN(bm, X1 - XLenght, Y1, X1 - XLenght, Y2, Pens.Cyan)
        Dim Xkhoangcach As Decimal = Bar_Info.B_SNode.C_A * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Dim SNode_Num As Decimal = Math.Round(XLenght / Xkhoangcach)
        For j As Integer = 1 To SNode_Num
            ' Nodes start Ao2 inside the hook end at X1 - XLenght and step rightward toward the
            ' support, one spacing at a time.
            Dim X_Temp As Decimal = (X1 - XLenght + YkhoangHo + (j - 1) * Xkhoangcach)
            GRAPHIC_Add_SNode_SAN(bm, X_Temp, Y1 + YkhoangHo)
        Next
    End Sub

End Module
