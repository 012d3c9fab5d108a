''' <summary>
''' Draws an elevation of a multi-span beam onto a bitmap and shows it in the form's model picture
''' box. Node positions come from the cumulative span lengths in Span_List, and each support's faces
''' are offset from its axis by the support section's C_Dx and A_B. Draw_Model first calls
''' Xac_Dinh_Ty_Le_Ve, which fills the shared SYS_Draw_* scale, origin and limit values. The spans,
''' supports, selection box and, for the reinforcement tabs, bar lines are then drawn. Every drawing
''' routine maps model coordinates to pixels through Design_Doi_Toa_Do_X and Design_Doi_Toa_Do_Y, so
''' the scale step must run before any of them.
''' </summary>
Module molDraw
    ''' <summary>
    ''' Returns the model X of node supID's axis as the sum of span lengths 1 through supID, with
    ''' node 0 at zero. For example, with span lengths 4 and 5, X_Node(2) = 9. A negative supID
    ''' skips the loop and also yields 0.
    ''' </summary>
    Public Function X_Node(ByVal supID) As Decimal
        If supID = 0 Then
            X_Node = 0
            Exit Function
        End If

        X_Node = 0
        For i = 1 To supID
            X_Node += Span_List(i).A_Lenght
        Next i
    End Function
    ''' <summary>
    ''' Right face of support iNode: for types 1 to 5 and 7 it is the axis minus C_Dx plus the
    ''' section width A_B, and for type 6 it is the axis itself. A type outside 1 to 7 matches no
    ''' case and returns the Decimal default 0. Example: axis 4, C_Dx 0.2, A_B 0.3 gives 4.1.
    ''' </summary>
    Public Function XR_Node(ByVal iNode) As Decimal
        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5
                XR_Node = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B
            Case 6
                XR_Node = X_Node(iNode)
            Case 7
                XR_Node = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B
        End Select
    End Function
    ''' <summary>
    ''' Left face of support iNode, the axis shifted left by C_Dx, or the axis itself for type 6.
    ''' With the same example numbers (axis 4, C_Dx 0.2) it is 3.8, so the support occupies 3.8 to
    ''' 4.1.
    ''' </summary>
    Public Function XL_Node(ByVal iNode) As Decimal
        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5
                XL_Node = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx
            Case 6
                XL_Node = X_Node(iNode)
            Case 7
                XL_Node = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx
        End Select
    End Function
    ''' <summary>
    ''' Clear length of span sID, measured between the right face of support sID-1 and the left face
    ''' of support sID. Example: faces at 0.15 and 3.8 give 3.65. An sID of zero or less returns 0,
    ''' so callers can pass sID = SNode without testing for the first node.
    ''' </summary>
    Public Function X_ClearSpan(ByVal sID) As Decimal
        If sID <= 0 Then
            X_ClearSpan = 0
            Exit Function
        End If

        X_ClearSpan = XL_Node(sID) - XR_Node(sID - 1)
    End Function
    ''' <summary>
    ''' Fills the shared drawing state used by Design_Doi_Toa_Do_X and Design_Doi_Toa_Do_Y. It must
    ''' run on the target bitmap before any routine that draws on it.
    ''' </summary>
    Public Sub Xac_Dinh_Ty_Le_Ve(ByRef bm As Bitmap)
        Dim w As Decimal = bm.Width
        Dim H As Decimal = bm.Height
        ' Full drawn length runs from the left face of support 0 to the right face of the last
        ' support.
        Dim L As Decimal = XR_Node(Span_Num) - XL_Node(0)
        ' Pixel margins: du on each side horizontally, and dv used twice above and twice below
        ' vertically.
        Dim du As Decimal = 50
        Dim dv As Decimal = 20
        ' Vertical extent over all spans, where each span's top is D_Dy and its bottom is D_Dy -
        ' B_H. The extent starts from span 1 and widens to the highest top and the lowest bottom.
        Dim Dy_max As Decimal = Span_List(1).B_Section.D_Dy
        Dim Dy_min As Decimal = Span_List(1).B_Section.D_Dy - Span_List(1).B_Section.B_H
        For j As Integer = 1 To Span_Num
            If Dy_max < Span_List(j).B_Section.D_Dy Then
                Dy_max = Span_List(j).B_Section.D_Dy
            End If
            If Dy_min > (Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H) Then
                Dy_min = Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H
            End If
        Next

        ' The smaller of the horizontal and vertical fits keeps the whole beam inside the bitmap.
        ' Example: an 800 by 400 bitmap with L = 10 and depth range 0.5 gives min(700/10, 320/0.5)
        ' = min(70, 640) = 70 pixels per unit.
        SYS_Draw_Scale = Math.Min((w - 2 * du) / L, (H - 4 * dv) / Math.Abs(Dy_max - Dy_min))

        ' The origin is placed so that XL_Node(0), which lies C_Dx left of node 0, lands exactly
        ' du pixels from the left edge. For type 6, XL_Node(0) is 0, so node 0 itself sits at du.
        Select Case Support_List(0).A_Type
            Case 1, 2, 3, 4, 5, 7
                SYS_Draw_Xo = du + Support_List(0).B_Section.C_Dx * SYS_Draw_Scale
            Case 6
                SYS_Draw_Xo = du
        End Select
        ' Places the midpoint of Dy_max and Dy_min at mid-height. Substituting into
        ' Design_Doi_Toa_Do_Y gives Yo - mid*scale = H/2.
        SYS_Draw_Yo = bm.Height / 2 + Convert.ToDouble((Dy_max + Dy_min) * SYS_Draw_Scale / 2)
        ' Pixel rows dv beyond the top and bottom beam edges. Because screen Y grows downward,
        ' Ymax is the smaller pixel value (upper line) and Ymin the larger (lower line). Support
        ' faces, sub-point lines and selection boxes are drawn between these two rows.
        SYS_Draw_Ymax = (SYS_Draw_Yo - Dy_max * SYS_Draw_Scale) - dv
        SYS_Draw_Ymin = (SYS_Draw_Yo - Dy_min * SYS_Draw_Scale) + dv
    End Sub
    ''' <summary>
    ''' Model X to pixel column: origin plus X times the shared scale.
    ''' </summary>
    Public Function Design_Doi_Toa_Do_X(ByVal X As Decimal) As Decimal
        Return SYS_Draw_Xo + X * SYS_Draw_Scale
    End Function
    ''' <summary>
    ''' Model Y to pixel row; the subtraction flips the axis so that larger model Y is drawn higher
    ''' on the screen.
    ''' </summary>
    Public Function Design_Doi_Toa_Do_Y(ByVal Y As Decimal) As Decimal
        Return SYS_Draw_Yo - Y * SYS_Draw_Scale
    End Function
    ''' <summary>
    ''' Each helper opens its own Graphics on the bitmap and disposes it, so the helpers can be
    ''' called in any order. The Decimal arguments reach DrawLine as pixel values.
    ''' </summary>
    Public Sub Add_Line(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim grFX As Graphics = Graphics.FromImage(bm)
        grFX.DrawLine(tPen, X1, Y1, X2, Y2)
        grFX.Dispose()
    End Sub
    Public Sub Add_Rectangule(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim grFX As Graphics = Graphics.FromImage(bm)
        ' DrawRectangle needs the top-left corner and a non-negative size, so the corners are
        ' normalized. Callers may therefore pass the two corners in either order.
        grFX.DrawRectangle(tPen, Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X1 - X2), Math.Abs(Y1 - Y2))
        grFX.Dispose()
    End Sub
    Public Sub Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal)
        Dim ftxt As New Font("Arial", 12, FontStyle.Regular)
        Dim grFX As Graphics = Graphics.FromImage(bm)
        ' Draws white 12-point Arial text with its top-left corner at (X, Y).
        grFX.DrawString(tText, ftxt, Brushes.White, X, Y)
        grFX.Dispose()
        ftxt.Dispose()
    End Sub
    Public Sub Add_Axis_Label(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal tLabel As String)
        Dim grFX As Graphics = Graphics.FromImage(bm)
        ' Draws a 30-pixel black disc with a blue rim centred on (X, Y). The label is then offset
        ' up and left so that short text sits roughly inside the disc.
        grFX.FillEllipse(Brushes.Black, X - 15, Y - 15, 30, 30)
        grFX.DrawEllipse(Pens.Blue, X - 15, Y - 15, 30, 30)
        grFX.Dispose()
        Add_Text(bm, tLabel, X - 7, Y - 10)
    End Sub
    ''' <summary>
    ''' Builds a fresh bitmap the size of the picture box and draws it in layers: scale, spans,
    ''' supports and selection box first, then the bar layer for the active tab on top. Any
    ''' exception is caught before the picture box is updated, so the previously shown image stays
    ''' in place.
    ''' </summary>
    Public Sub Draw_Model()
        Try
            Dim w As Integer = frmBeam_Full.picModel.Width
            Dim H As Integer = frmBeam_Full.picModel.Height
            Dim bm As New Bitmap(w, H)

            Xac_Dinh_Ty_Le_Ve(bm)
            Draw_Beam_Model_Span_Ex(bm)
            Draw_Beam_Model_Support_Ex(bm)
            Draw_Beam_Model_Select_Ex(bm)
            If SYS_Tab_Section = SYS_ID_TAB_SECTION_04_BAR_MAIN_BOT Then
                Draw_Bar_Main_Bottom(bm)
            End If
            If SYS_Tab_Section = SYS_ID_TAB_SECTION_05_BAR_ADD_BOT Then
                Draw_Bar_Add_Bottom(bm)
            End If
            If SYS_Tab_Section = SYS_ID_TAB_SECTION_06_BAR_MAIN_TOP Then
                Draw_Bar_Main_Top(bm)
            End If
            If SYS_Tab_Section = SYS_ID_TAB_SECTION_07_BAR_ADD_TOP Then
                Draw_Bar_Add_Top(bm)
            End If
            ' The old image is disposed only after the new bitmap is assigned, so the control
            ' never holds a disposed image.
            Dim oldImage As Image = frmBeam_Full.picModel.Image
            frmBeam_Full.picModel.Image = bm
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws each span's top and bottom edges between the right face of support j-1 and the left
    ''' face of support j. Supports are drawn afterwards, filling the gaps between spans.
    ''' </summary>
    Public Sub Draw_Beam_Model_Span_Ex(ByRef bm As Bitmap)
        For j As Integer = 1 To Span_Num
            'X-Axis
            Dim X_Node_Left As Decimal = XR_Node(j - 1)
            X_Node_Left = Design_Doi_Toa_Do_X(X_Node_Left)
            Dim X_Node_Right As Decimal = XL_Node(j)
            X_Node_Right = Design_Doi_Toa_Do_X(X_Node_Right)
            'Y-Axis
            Dim Y_Top As Decimal = Span_List(j).B_Section.D_Dy
            Dim Y_Bot As Decimal = Span_List(j).B_Section.D_Dy - Span_List(j).B_Section.B_H
            Y_Top = Design_Doi_Toa_Do_Y(Y_Top)
            Y_Bot = Design_Doi_Toa_Do_Y(Y_Bot)
            Dim tColor As Color = Color.YellowGreen

            Add_Line(bm, X_Node_Left, Y_Top, X_Node_Right, Y_Top, New Pen(tColor, 2))
            Add_Line(bm, X_Node_Left, Y_Bot, X_Node_Right, Y_Bot, New Pen(tColor, 2))
            '-----------------------------------------------------------------------------------------------------
            For k As Integer = 1 To Span_List(j).D_SubPoint_Num
                Dim X_Node_Cur As Decimal = X_Node(j - 1) + SubPoint_List(j, k).B_X
                X_Node_Cur = Design_Doi_Toa_Do_X(X_Node_Cur)
                Add_Line(bm, X_Node_Cur, SYS_Draw_Ymin, X_Node_Cur, SYS_Draw_Ymax, Pens.Yellow)
            Next k
        Next j
    End Sub
    ''' <summary>
    ''' Draws supports in two passes: first the dashed axis, numbered node marker and optional axis
    ''' label for every node, then the support outline chosen by A_Type. In the second pass,
    ''' Span_List(j) is the span left of node j and Span_List(j + 1) the span right of it.
    ''' </summary>
    Public Sub Draw_Beam_Model_Support_Ex(ByRef bm As Bitmap)
        Dim tColor As Color = Color.YellowGreen
        Dim tColorRed As Color = Color.Red
        Dim tColorVio As Color = Color.Violet
        Dim X_Node_Cur As Decimal, X_Node_Left As Decimal, X_Node_Right As Decimal, _
            Y_Node_Top As Decimal, Y_Node_Bot As Decimal, Y_Node_Top_Next As Decimal, _
            Y_Node_Bot_Next As Decimal, Y_Node_Add_Top As Decimal, Y_Node_Add_Bot As Decimal

        For j As Integer = 0 To Span_Num
            'Add Support Node coordinate

            X_Node_Cur = X_Node(j)
            ' The axis runs 30 pixels short of the top and bottom edges of the bitmap, leaving
            ' room for the node number circle above and the axis label circle below.
            Y_Node_Top = 30
            Y_Node_Bot = bm.Height - 30
            X_Node_Cur = Design_Doi_Toa_Do_X(X_Node_Cur)

            Dim tPen_Axis As Pen = New Pen(Color.Black)
            tPen_Axis.DashStyle = Drawing2D.DashStyle.DashDotDot
            Add_Line(bm, X_Node_Cur, Y_Node_Top, X_Node_Cur, Y_Node_Bot, tPen_Axis)
            Dim grFX As Graphics = Graphics.FromImage(bm)
            grFX.FillEllipse(Brushes.DimGray, X_Node_Cur - 10, 5, 20, 20)
            grFX.DrawEllipse(Pens.YellowGreen, X_Node_Cur - 10, 5, 20, 20)
            grFX.Dispose()

            Add_Text(bm, CStr(j), X_Node_Cur - 7, 6)
            If Support_List(j).C_Axis_Label.B_Enable = True Then
                ' The axis label is centred 20 pixels above the bottom edge, and its text is
                ' trimmed before drawing.
                Add_Axis_Label(bm, X_Node_Cur, bm.Height - 20, Support_List(j).C_Axis_Label.A_Axis_Label.Trim)
            End If

        Next j

        For j As Integer = 0 To Span_Num
            X_Node_Cur = X_Node(j)
            X_Node_Left = XL_Node(j) : X_Node_Right = XR_Node(j)
            Y_Node_Top = Span_List(j).B_Section.D_Dy
            Y_Node_Bot = Y_Node_Top - Span_List(j).B_Section.B_H
            Y_Node_Top_Next = Span_List(j + 1).B_Section.D_Dy
            Y_Node_Bot_Next = Y_Node_Top_Next - Span_List(j + 1).B_Section.B_H
            Y_Node_Add_Top = Support_List(j).B_Section.D_Dy
            Y_Node_Add_Bot = Y_Node_Add_Top - Support_List(j).B_Section.B_H

            X_Node_Cur = Design_Doi_Toa_Do_X(X_Node_Cur)
            X_Node_Left = Design_Doi_Toa_Do_X(X_Node_Left)
            X_Node_Right = Design_Doi_Toa_Do_X(X_Node_Right)

            Y_Node_Top = Design_Doi_Toa_Do_Y(Y_Node_Top)
            Y_Node_Bot = Design_Doi_Toa_Do_Y(Y_Node_Bot)
            Y_Node_Top_Next = Design_Doi_Toa_Do_Y(Y_Node_Top_Next)
            Y_Node_Bot_Next = Design_Doi_Toa_Do_Y(Y_Node_Bot_Next)
            Y_Node_Add_Top = Design_Doi_Toa_Do_Y(Y_Node_Add_Top)
            Y_Node_Add_Bot = Design_Doi_Toa_Do_Y(Y_Node_Add_Bot)

            ' Each case closes the outline between the adjacent span edges and the support's own
            ' extent. For types 4 and 5, that extent is the support section's own top (D_Dy) and
            ' bottom (D_Dy - B_H).
            Select Case Support_List(j).A_Type
                ' Types 1 and 2 draw both faces from the adjacent span edges out to the Ymax and
                ' Ymin rows. At an end node the outer face is a single full-height line. Violet
                ' lines at Ymax and Ymin then cap the support.
                Case 1, 2
                    If j = 0 Then
                        Add_Line(bm, X_Node_Left, SYS_Draw_Ymax, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Top_Next, X_Node_Right, SYS_Draw_Ymax, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Bot_Next, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))

                    ElseIf j = Span_Num Then
                        Add_Line(bm, X_Node_Right, SYS_Draw_Ymax, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, SYS_Draw_Ymax, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                    Else
                        Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, SYS_Draw_Ymax, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Top_Next, X_Node_Right, SYS_Draw_Ymax, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Bot_Next, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))
                    End If
                    Add_Line(bm, X_Node_Left, SYS_Draw_Ymax, X_Node_Right, SYS_Draw_Ymax, New Pen(tColorVio, 2))
                    Add_Line(bm, X_Node_Left, SYS_Draw_Ymin, X_Node_Right, SYS_Draw_Ymin, New Pen(tColorVio, 2))

                ' Type 3 draws the full-height violet face on the left at node 0 and on the right
                ' at every other node, and joins the inner face to the adjacent span's edges.
                Case 3
                    If j = 0 Then
                        Add_Line(bm, X_Node_Left, SYS_Draw_Ymax, X_Node_Left, SYS_Draw_Ymin, New Pen(tColorVio, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Top_Next, X_Node_Right, SYS_Draw_Ymax, New Pen(tColorVio, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Bot_Next, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))

                    Else
                        Add_Line(bm, X_Node_Right, SYS_Draw_Ymax, X_Node_Right, SYS_Draw_Ymin, New Pen(tColorVio, 2))
                        Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, SYS_Draw_Ymax, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                    End If
                    Add_Line(bm, X_Node_Left, SYS_Draw_Ymax, X_Node_Right, SYS_Draw_Ymax, New Pen(tColorVio, 2))
                    Add_Line(bm, X_Node_Left, SYS_Draw_Ymin, X_Node_Right, SYS_Draw_Ymin, New Pen(tColorVio, 2))
                ' Types 4 and 5 step from the left span's edges to the support section's edges and
                ' back to the right span's edges. The outline is closed with a vertical line only
                ' at the first and last node.
                Case 4, 5
                    Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, Y_Node_Add_Top, New Pen(tColor, 2))
                    Add_Line(bm, X_Node_Left, Y_Node_Add_Top, X_Node_Right, Y_Node_Add_Top, New Pen(tColor, 2))
                    Add_Line(bm, X_Node_Right, Y_Node_Add_Top, X_Node_Right, Y_Node_Top_Next, New Pen(tColor, 2))

                    Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, Y_Node_Add_Bot, New Pen(tColor, 2))
                    Add_Line(bm, X_Node_Left, Y_Node_Add_Bot, X_Node_Right, Y_Node_Add_Bot, New Pen(tColor, 2))
                    Add_Line(bm, X_Node_Right, Y_Node_Add_Bot, X_Node_Right, Y_Node_Bot_Next, New Pen(tColor, 2))
                    If j = 0 Then
                        Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, Y_Node_Bot, New Pen(tColor, 2))
                    End If
                    If j = Span_Num Then
                        Add_Line(bm, X_Node_Right, Y_Node_Top_Next, X_Node_Right, Y_Node_Bot_Next, New Pen(tColor, 2))
                    End If
                ' Type 6 has no width, so only a vertical line at the axis is drawn, as deep as
                ' the right span at node 0 and as the left span elsewhere.
                Case 6
                    If j = 0 Then
                        Add_Line(bm, X_Node_Cur, Y_Node_Top_Next, X_Node_Cur, Y_Node_Bot_Next, New Pen(tColor, 2))
                    Else
                        Add_Line(bm, X_Node_Cur, Y_Node_Top, X_Node_Cur, Y_Node_Bot, New Pen(tColor, 2))
                    End If

                ' Type 7 draws faces down to the Ymin row, a top line at the left span's top
                ' level, and a violet base line at Ymin.
                Case 7
                    If j = 0 Then
                        Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                        Add_Line(bm, X_Node_Right, Y_Node_Bot_Next, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))
                    Else
                        If j = Span_Num Then
                            Add_Line(bm, X_Node_Right, Y_Node_Top, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))
                            Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                        Else
                            Add_Line(bm, X_Node_Left, Y_Node_Bot, X_Node_Left, SYS_Draw_Ymin, New Pen(tColor, 2))
                            Add_Line(bm, X_Node_Right, Y_Node_Bot_Next, X_Node_Right, SYS_Draw_Ymin, New Pen(tColor, 2))
                        End If
                    End If
                    Add_Line(bm, X_Node_Left, Y_Node_Top, X_Node_Right, Y_Node_Top, New Pen(tColor, 2))
                    Add_Line(bm, X_Node_Left, SYS_Draw_Ymin, X_Node_Right, SYS_Draw_Ymin, New Pen(tColorVio, 2))
            End Select
        Next j

    End Sub
    ''' <summary>
    ''' Outlines the current selection with a blue rectangle 10 pixels beyond the Ymax and Ymin
    ''' rows. Tabs not listed in the cases draw nothing.
    ''' </summary>
    Public Sub Draw_Beam_Model_Select_Ex(ByRef bm As Bitmap)
        Dim X_Node_Left As Decimal, X_Node_Right As Decimal, _
            Y_Node_Top As Decimal, Y_Node_Bot As Decimal, X_Node_Cur As Decimal
        Select Case SYS_Tab_Section
            Case SYS_ID_TAB_SECTION_01_GEOMETRY, SYS_ID_TAB_SECTION_02_SLAB, SYS_ID_TAB_SECTION_08_STIRRUP, SYS_ID_TAB_SECTION_09_SUB_POINT
                ' A span is boxed between its two node axes, inset 5 pixels on each side.
                X_Node_Left = X_Node(SYS_Current_Span - 1)
                X_Node_Right = X_Node(SYS_Current_Span)
                X_Node_Left = Design_Doi_Toa_Do_X(X_Node_Left) + 5
                X_Node_Right = Design_Doi_Toa_Do_X(X_Node_Right) - 5
                Y_Node_Top = SYS_Draw_Ymax - 10
                Y_Node_Bot = SYS_Draw_Ymin + 10
                Add_Rectangule(bm, X_Node_Left, Y_Node_Top, X_Node_Right, Y_Node_Bot, New Pen(Color.Blue, 1))
            Case SYS_ID_TAB_SECTION_03_SUPPORT
                Select Case Support_List(SYS_Current_Support).A_Type
                    Case 1, 2, 3, 4, 5, 7
                        ' A support with width is boxed from its left face to its right face,
                        ' widened 5 pixels each side.
                        X_Node_Left = XL_Node(SYS_Current_Support)
                        X_Node_Right = XR_Node(SYS_Current_Support)
                        X_Node_Left = Design_Doi_Toa_Do_X(X_Node_Left) - 5
                        X_Node_Right = Design_Doi_Toa_Do_X(X_Node_Right) + 5
                        Y_Node_Top = SYS_Draw_Ymax - 10
                        Y_Node_Bot = SYS_Draw_Ymin + 10
                        Add_Rectangule(bm, X_Node_Left, Y_Node_Top, X_Node_Right, Y_Node_Bot, New Pen(Color.Blue, 1))

                    Case 6
                        ' A type 6 support has no faces, so a 10-pixel-wide box is centred on its
                        ' axis.
                        X_Node_Cur = Design_Doi_Toa_Do_X(X_Node(SYS_Current_Support))
                        X_Node_Left = X_Node_Cur - 5
                        X_Node_Right = X_Node_Cur + 5
                        Y_Node_Top = SYS_Draw_Ymax - 10
                        Y_Node_Bot = SYS_Draw_Ymin + 10
                        Add_Rectangule(bm, X_Node_Left, Y_Node_Top, X_Node_Right, Y_Node_Bot, New Pen(Color.Blue, 1))
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Draws stored bottom main bars as thin red lines and the bar currently set in the form's
    ''' combo boxes as a thick one. Each line runs from node axis to node axis, pulled in 10 pixels
    ''' at each end.
    ''' </summary>
    Public Sub Draw_Bar_Main_Bottom(ByRef bm As Bitmap)
        For i As Integer = 1 To Bar_Main_Bottom_Num
            Dim tBar As Bar_Main_Info = Bar_Main_Bottom_List(i)
            Dim XS_Bar As Decimal = X_Node(tBar.D_SNode)
            Dim XE_Bar As Decimal = X_Node(tBar.E_ENode)
            ' Height is the bottom of the span right of the start node. The 4-pixel subtraction
            ' after mapping moves the line up, inside the beam.
            Dim YB_Bar As Decimal = Span_List(tBar.D_SNode + 1).B_Section.D_Dy - Span_List(tBar.D_SNode + 1).B_Section.B_H
            XS_Bar = Design_Doi_Toa_Do_X(XS_Bar) + 10
            XE_Bar = Design_Doi_Toa_Do_X(XE_Bar) - 10
            YB_Bar = Design_Doi_Toa_Do_Y(YB_Bar) - 4

            Add_Line(bm, XS_Bar, YB_Bar, XE_Bar, YB_Bar, New Pen(Color.Red, 1))

        Next
        ' With no start nodes in the combo box there is no pending selection, so only the stored
        ' bars are drawn.
        If frmBeam_Full.cboMBB_SNode.Items.Count = 0 Then Exit Sub
        Dim ISNode As Integer = frmBeam_Full.cboMBB_SNode.SelectedItem
        Dim IENode As Integer = frmBeam_Full.cboMBB_ENode.SelectedItem
        Dim XS As Decimal = X_Node(ISNode)
        Dim XE As Decimal = X_Node(IENode)
        Dim YB As Decimal = Span_List(ISNode + 1).B_Section.D_Dy - Span_List(ISNode + 1).B_Section.B_H
        XS = Design_Doi_Toa_Do_X(XS) + 10
        XE = Design_Doi_Toa_Do_X(XE) - 10
        YB = Design_Doi_Toa_Do_Y(YB) - 4
        Add_Line(bm, XS, YB, XE, YB, New Pen(Color.Red, 3))
    End Sub
    Public Sub Draw_Bar_Add_Bottom(ByRef bm As Bitmap)
        For i As Integer = 1 To Bar_Add_Bottom_Num
            Dim tBar As Bar_Add_Info = Bar_Add_Bottom_List(i)
            Dim YB_Bar As Decimal = Span_List(tBar.E_SNode + 1).B_Section.D_Dy - Span_List(tBar.E_SNode + 1).B_Section.B_H
            Dim XS_Bar As Decimal, XE_Bar As Decimal
            ' Start type 1 begins one-eighth of the clear span past the right face of the start
            ' support. Example: face 0.15 and clear span 4.8 give 0.75. Type 2 starts at the left
            ' face and type 3 at the right face.
            Select Case tBar.F_SType
                Case 1
                    XS_Bar = XR_Node(tBar.E_SNode) + X_ClearSpan(tBar.E_SNode + 1) / 8
                Case 2
                    XS_Bar = XL_Node(tBar.E_SNode)
                Case 3
                    XS_Bar = XR_Node(tBar.E_SNode)
            End Select
            ' End type 1 stops one-eighth of the clear span before the left face of the end
            ' support, measured on the span that ends there. Type 2 ends at the right face and
            ' type 3 at the left face.
            Select Case tBar.H_EType
                Case 1
                    XE_Bar = XL_Node(tBar.G_ENode) - X_ClearSpan(tBar.G_ENode) / 8
                Case 2
                    XE_Bar = XR_Node(tBar.G_ENode)
                Case 3
                    XE_Bar = XL_Node(tBar.G_ENode)
            End Select
            XS_Bar = Design_Doi_Toa_Do_X(XS_Bar)
            XE_Bar = Design_Doi_Toa_Do_X(XE_Bar)
            Select Case tBar.D_Loc
                Case 1
                    YB_Bar = Design_Doi_Toa_Do_Y(YB_Bar) - 4
                Case 2
                    YB_Bar = Design_Doi_Toa_Do_Y(YB_Bar) - 8
                Case 3
                    YB_Bar = Design_Doi_Toa_Do_Y(YB_Bar) - 12
            End Select
            Add_Line(bm, XS_Bar, YB_Bar, XE_Bar, YB_Bar, New Pen(Color.Red, 1))
        Next
        ' The pending bar from the combo boxes is drawn thick, using the same start and end rules
        ' as the stored bars.
        If frmBeam_Full.cboABB_SNode.Items.Count = 0 Then Exit Sub
        Dim ISNode As Integer = frmBeam_Full.cboABB_SNode.SelectedItem
        Dim IENode As Integer = frmBeam_Full.cboABB_ENode.SelectedItem
        Dim ILoc As Integer = frmBeam_Full.cboABB_Loc.SelectedItem
        Dim iSType As Integer = frmBeam_Full.cboABB_SType.SelectedItem
        Dim iETType As Integer = frmBeam_Full.cboABB_EType.SelectedItem
        Dim YB As Decimal, XS As Decimal, XE As Decimal
        YB = Span_List(ISNode + 1).B_Section.D_Dy - Span_List(ISNode + 1).B_Section.B_H

        Dim XS_L As Decimal = X_ClearSpan(ISNode + 1), XE_L As Decimal = X_ClearSpan(IENode)
        ' Only row codes 1 to 3 use the face and one-eighth rules. Any other row code falls back
        ' to the two node axes.
        If ILoc = 1 Or ILoc = 2 Or ILoc = 3 Then
            Select Case iSType
                Case 1
                    XS = XR_Node(ISNode) + XS_L / 8
                Case 2
                    XS = XL_Node(ISNode)
                Case 3
                    XS = XR_Node(ISNode)
            End Select
            Select Case iETType
                Case 1
                    XE = XL_Node(IENode) - XE_L / 8
                Case 2
                    XE = XR_Node(IENode)
                Case 3
                    XE = XL_Node(IENode)
            End Select
        Else
            XS = X_Node(ISNode)
            XE = X_Node(IENode)
        End If

        XS = Design_Doi_Toa_Do_X(XS)
        XE = Design_Doi_Toa_Do_X(XE)

        Select Case ILoc
            Case 1
                YB = Design_Doi_Toa_Do_Y(YB) - 4
            Case 2
                YB = Design_Doi_Toa_Do_Y(YB) - 8
            Case 3
                YB = Design_Doi_Toa_Do_Y(YB) - 12
        End Select
        Add_Line(bm, XS, YB, XE, YB, New Pen(Color.Red, 3))
    End Sub
    ''' <summary>
    ''' Draws top main bars like the bottom ones, but at the top of the span right of the start
    ''' node. The 4 pixels are added after mapping, which moves the line down, inside the beam.
    ''' </summary>
    Public Sub Draw_Bar_Main_Top(ByRef bm As Bitmap)
        For i As Integer = 1 To Bar_Main_Top_Num
            Dim tBar As Bar_Main_Info = Bar_Main_Top_List(i)
            Dim XS_Bar As Decimal = X_Node(tBar.D_SNode)
            Dim XE_Bar As Decimal = X_Node(tBar.E_ENode)
            Dim YT_Bar As Decimal = Span_List(tBar.D_SNode + 1).B_Section.D_Dy
            XS_Bar = Design_Doi_Toa_Do_X(XS_Bar) + 10
            XE_Bar = Design_Doi_Toa_Do_X(XE_Bar) - 10
            YT_Bar = Design_Doi_Toa_Do_Y(YT_Bar) + 4
            Add_Line(bm, XS_Bar, YT_Bar, XE_Bar, YT_Bar, New Pen(Color.Red, 1))
        Next
        ' As with the bottom bars, an empty start combo box means only the stored bars are drawn.
        If frmBeam_Full.cboMTB_SNode.Items.Count = 0 Then Exit Sub
        Dim ISNode As Integer = frmBeam_Full.cboMTB_SNode.SelectedItem
        Dim IENode As Integer = frmBeam_Full.cboMTB_ENode.SelectedItem
        Dim XS As Decimal = X_Node(ISNode)
        Dim XE As Decimal = X_Node(IENode)
        Dim YT As Decimal = Span_List(ISNode + 1).B_Section.D_Dy

        XS = Design_Doi_Toa_Do_X(XS) + 10
        XE = Design_Doi_Toa_Do_X(XE) - 10
        YT = Design_Doi_Toa_Do_Y(YT) + 4
        Add_Line(bm, XS, YT, XE, YT, New Pen(Color.Red, 3))

    End Sub
    ''' <summary>
    ''' Draws additional top bars, which by default run from the left face of the start support to
    ''' the right face of the end support.
    ''' </summary>
    Public Sub Draw_Bar_Add_Top(ByRef bm As Bitmap)
        For i As Integer = 1 To Bar_Add_Top_Num
            Dim tBar As Bar_Add_Info = Bar_Add_Top_List(i)
            Dim XS_Bar As Decimal = XL_Node(tBar.E_SNode)
            Dim XE_Bar As Decimal = XR_Node(tBar.G_ENode)
            Dim YT_Bar As Decimal
            ' The extension divisor is 3, 4 or 5 for rows 1, 2 or 3, and 3 for any other row.
            ' Example: a clear span of 6 on row 2 extends the bar by 1.5.
            Dim iDivStart As Integer = 3
            If tBar.D_Loc = 2 Then iDivStart = 4
            If tBar.D_Loc = 3 Then iDivStart = 5
            ' Type 1 extends the start into the span left of the start support and the end into
            ' the span right of the end support, each by that span's clear length divided by the
            ' divisor.
            If tBar.F_SType = 1 Then XS_Bar = XL_Node(tBar.E_SNode) - X_ClearSpan(tBar.E_SNode) / iDivStart
            If tBar.H_EType = 1 Then XE_Bar = XR_Node(tBar.G_ENode) + X_ClearSpan(tBar.G_ENode + 1) / iDivStart
            ' A start extended leftward sits at the top of the span it extends into (span
            ' E_SNode); otherwise the top of the span right of the start node is used.
            If tBar.F_SType = 1 Then YT_Bar = Span_List(tBar.E_SNode).B_Section.D_Dy Else YT_Bar = Span_List(tBar.E_SNode + 1).B_Section.D_Dy

            XS_Bar = Design_Doi_Toa_Do_X(XS_Bar)
            XE_Bar = Design_Doi_Toa_Do_X(XE_Bar)
            Select Case tBar.D_Loc
                Case 1
                    YT_Bar = Design_Doi_Toa_Do_Y(YT_Bar) + 4
                Case 2
                    YT_Bar = Design_Doi_Toa_Do_Y(YT_Bar) + 8
                Case 3
                    YT_Bar = Design_Doi_Toa_Do_Y(YT_Bar) + 12
            End Select
            Add_Line(bm, XS_Bar, YT_Bar, XE_Bar, YT_Bar, New Pen(Color.Red, 1))
        Next
        ' The pending selection repeats the stored-bar rules using the combo-box values, drawn
        ' with a 3-pixel pen.
        If frmBeam_Full.cboATB_SNode.Items.Count = 0 Then Exit Sub
        Dim ILoc As Integer = frmBeam_Full.cboATB_Loc.SelectedItem
        Dim SNode As Integer = frmBeam_Full.cboATB_SNode.SelectedItem
        Dim SType As Integer = frmBeam_Full.cboATB_SType.SelectedItem
        Dim ENode As Integer = frmBeam_Full.cboATB_ENode.SelectedItem
        Dim EType As Integer = frmBeam_Full.cboATB_EType.SelectedItem
        Dim XS As Decimal = XL_Node(SNode)
        Dim XE As Decimal = XR_Node(ENode)
        Dim Lo_Start As Decimal = X_ClearSpan(SNode)
        Dim Lo_End As Decimal = X_ClearSpan(ENode + 1)
        Dim DivStart As Integer = 3
        If ILoc = 2 Then DivStart = 4
        If ILoc = 3 Then DivStart = 5
        If SType = 1 Then XS = XL_Node(SNode) - Lo_Start / DivStart
        If EType = 1 Then XE = XR_Node(ENode) + Lo_End / DivStart
        Dim YT As Decimal
        If SType = 1 Then YT = Span_List(SNode).B_Section.D_Dy Else YT = Span_List(SNode + 1).B_Section.D_Dy
        XS = Design_Doi_Toa_Do_X(XS)
        XE = Design_Doi_Toa_Do_X(XE)
        Select Case ILoc
            Case 1
                YT = Design_Doi_Toa_Do_Y(YT) + 4
            Case 2
                YT = Design_Doi_Toa_Do_Y(YT) + 8
            Case 3
                YT = Design_Doi_Toa_Do_Y(YT) + 12
        End Select
        Add_Line(bm, XS, YT, XE, YT, New Pen(Color.Red, 3))
    End Sub

End Module
