' Renders the beam elevation on the model canvas and handles the form's save and cancel buttons.
' It draws support axes and column outlines, a highlight box for the selected span or support, and
' the four rebar groups: main bottom, additional bottom, main top and additional top. For each bar
' group, the stored bars are drawn thin and a live preview built from the combo boxes is drawn
' thick. All drawing shares Span_Num, the node arrays MX_Node, MXL_Node and MXR_Node, SpanH, ToSX
' and ToSY, and the current span and support indices. A canvas click updates those indices,
' refreshes the panel for the active tab and then asks Draw_Model_Canvas for a redraw. Saving
' first checks that every span has both main bar groups, then copies shared settings across spans
' before collecting the result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Linq

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits Window

    ' =========================================================
    ' DRAW SUPPORT / SELECT
    ' =========================================================
    Private Sub Draw_Support_Canvas()
        ' Makes two passes over supports 0 to Span_Num. The first draws each support's centre
        ' axis, a numbered tag and an optional grid label; the second draws column outlines shaped
        ' by the support's A_Type. For support i, SpanH(i) is the depth of the span on its left
        ' and SpanH(i+1) the span on its right, so SpanH is read at indices 0 through Span_Num+1.
        Dim n As Integer = Span_Num

        ' Support lines
        For i = 0 To n
            ' The axis lies midway between the left and right faces; for example, faces at 2.8 and
            ' 3.2 give a centre of 3.0 before ToSX maps it to pixels.
            Dim sx As Double = ToSX((MXL_Node(i) + MXR_Node(i)) / 2D)
            PicLine(sx, _drYmax, sx, _drYmin, Brushes.DodgerBlue, 0.5)
            ' The tag box reaches 20 px past _drYmax, and the index text is offset 6 px left and 2
            ' px in so that it sits inside the box.
            PicRect(sx - 10, _drYmax, sx + 10, CDbl(_drYmax) + 20, Brushes.Gray, 0.5)
            PicText(i.ToString(), sx - 6, CDbl(_drYmax) + 2, Brushes.White)

            ' The grid label is drawn only when it is enabled and not blank, and surrounding
            ' whitespace is trimmed first.
            If Support_List(i).C_Axis_Label.B_Enable Then
                Dim lbl As String = Support_List(i).C_Axis_Label.A_Axis_Label
                If Not String.IsNullOrWhiteSpace(lbl) Then
                    PicAxisLabel(sx, CDbl(_drYmin) + 20, lbl.Trim())
                End If
            End If
        Next

        ' Span slab indicators
        For i = 0 To Span_Num
            Dim cx As Double = ToSX((MXL_Node(i) + MXR_Node(i)) / 2)
            Dim lx As Double = ToSX(MXL_Node(i))
            Dim rx As Double = ToSX(MXR_Node(i))

            ' The beam top is at model y 0 and each soffit is at minus the span depth, so two
            ' adjacent spans of different depth give two different soffit levels at one support.
            Dim hL As Decimal = SpanH(i)
            Dim hR As Decimal = SpanH(i + 1)
            Dim hB As Decimal = Support_List(i).B_Section.B_H

            Dim YtL As Double = ToSY(0)
            Dim YbL As Double = ToSY(-hL)
            Dim YtR As Double = ToSY(0)
            Dim YbR As Double = ToSY(-hR)
            Dim YtC As Double = ToSY(0)
            Dim YbC As Double = ToSY(-hB)

            Dim C_Main = Brushes.Lime
            Dim C_Oth = Brushes.Silver

            ' Any A_Type not listed below draws no outline, only the axis from the first pass.
            Select Case Support_List(i).A_Type
                Case 1, 2
                    ' For types 1 and 2, the outer face of an end support runs the full height.
                    ' Inner faces break between the beam top and the soffit, leaving a gap
                    ' SpanH(i) deep on the left and SpanH(i+1) deep on the right, so the beam
                    ' appears to run into the column.
                    If i = 0 Then
                        PicLine(lx, _drYmax, lx, _drYmin, C_Main, 1.0)
                        PicLine(rx, YtR, rx, _drYmax, C_Main, 1.0)
                        PicLine(rx, YbR, rx, _drYmin, C_Main, 1.0)
                    ElseIf i = Span_Num Then
                        PicLine(rx, _drYmax, rx, _drYmin, C_Main, 1.0)
                        PicLine(lx, YtL, lx, _drYmax, C_Main, 1.0)
                        PicLine(lx, YbL, lx, _drYmin, C_Main, 1.0)
                    Else
                        PicLine(lx, YtL, lx, _drYmax, C_Main, 1.0)
                        PicLine(lx, YbL, lx, _drYmin, C_Main, 1.0)
                        PicLine(rx, YtR, rx, _drYmax, C_Main, 1.0)
                        PicLine(rx, YbR, rx, _drYmin, C_Main, 1.0)
                    End If
                    ' The column is closed by silver lines at both ends of the drawing band.
                    PicLine(lx, _drYmax, rx, _drYmax, C_Oth, 1.0)
                    PicLine(lx, _drYmin, rx, _drYmin, C_Oth, 1.0)

                Case 3
                    ' Type 3 singles out only the first support; every other support, not just the
                    ' last, gets a full silver right face and a broken lime left face.
                    If i = 0 Then
                        PicLine(lx, _drYmax, lx, _drYmin, C_Oth, 1.0)
                        PicLine(rx, YtR, rx, _drYmax, C_Oth, 1.0)
                        PicLine(rx, YbR, rx, _drYmin, C_Main, 1.0)
                    Else
                        PicLine(rx, _drYmax, rx, _drYmin, C_Oth, 1.0)
                        PicLine(lx, YtL, lx, _drYmax, C_Main, 1.0)
                        PicLine(lx, YbL, lx, _drYmin, C_Main, 1.0)
                    End If
                    PicLine(lx, _drYmax, rx, _drYmax, C_Oth, 1.0)
                    PicLine(lx, _drYmin, rx, _drYmin, C_Oth, 1.0)

                Case 4
                    ' Type 4 draws a step: a top line at model y 0 and a second horizontal line at
                    ' the soffit of the adjacent span.
                    Dim Yc2 As Double = ToSY(0) ' Độ cao đỉnh chung
                    If i = 0 Then
                        Dim YtR2 As Double = ToSY(-SpanH(i + 1)) ' Nhịp bên phải thấp hơn
                        PicLine(lx, Yc2, rx, Yc2, C_Main, 1.0)  ' Đỉnh trái ngang
                        PicLine(lx, YtR2, rx, YtR2, C_Main, 1.0) ' Đỉnh phải thấp hơn
                        PicLine(lx, Yc2, lx, YtR2, C_Main, 1.0)  ' Nối thành bậc thang
                    ElseIf i = Span_Num Then
                        Dim YtL2 As Double = ToSY(-SpanH(i)) ' Nhịp bên trái thấp hơn
                        PicLine(lx, Yc2, rx, Yc2, C_Main, 1.0) ' Đỉnh phải ngang
                        PicLine(lx, YtL2, rx, YtL2, C_Main, 1.0) ' Đỉnh trái thấp
                        PicLine(rx, Yc2, rx, YtL2, C_Main, 1.0) ' Nối bậc thang
                    Else
                        Dim YtL2 As Double = ToSY(-SpanH(i))
                        Dim YtR2 As Double = ToSY(-SpanH(i + 1))
                        ' Mức đỉnh chung của nhịp gãy cho 4
                        Dim ybase As Double = Math.Max(YtL2, YtR2)
                        PicLine(lx, Yc2, rx, Yc2, C_Main, 1.0)
                        PicLine(lx, ybase, rx, ybase, C_Main, 1.0)
                        ' Nối hai mảng thang
                        If YtL2 < ybase Then PicLine(lx, YtL2, lx, ybase, C_Main, 1.0)
                        If YtR2 < ybase Then PicLine(rx, YtR2, rx, ybase, C_Main, 1.0)
                    End If

                ' Type 5 matches type 4 at the first support. Any other support uses the span on
                ' its left and puts the connector on its right face.
                Case 5
                    Dim Ybase As Double = ToSY(0)
                    If i = 0 Then
                        Dim YbR2 As Double = ToSY(-SpanH(i + 1))
                        PicLine(lx, Ybase, rx, Ybase, C_Main, 1.0)
                        PicLine(lx, YbR2, rx, YbR2, C_Main, 1.0)
                        PicLine(lx, Ybase, lx, YbR2, C_Main, 1.0)
                    Else
                        Dim YbL2 As Double = ToSY(-SpanH(i))
                        PicLine(lx, Ybase, rx, Ybase, C_Main, 1.0)
                        PicLine(lx, YbL2, rx, YbL2, C_Main, 1.0)
                        PicLine(rx, Ybase, rx, YbL2, C_Main, 1.0)
                    End If

                Case 6
                    Dim lLx As Double = ToSX(MXL_Node(i))
                    Dim RRx As Double = ToSX(MXR_Node(i))
                    ' At the first support the step uses the depth of span 1; at any other support
                    ' it uses the last span's depth whatever i is.
                    If i = 0 Then
                        ' Bậc thang theo chiều cao nhịp 1
                        Dim Yb As Double = ToSY(-SpanH(1))
                        PicLine(lLx, ToSY(0), lLx, Yb, C_Main, 1.0)
                        PicLine(lLx, ToSY(0), RRx, ToSY(0), C_Main, 1.0)
                        PicLine(lLx, Yb, RRx, Yb, C_Main, 1.0)
                    Else
                        ' Bậc thang theo chiều cao nhịp cuối
                        Dim Yb As Double = ToSY(-SpanH(Span_Num))
                        PicLine(RRx, ToSY(0), RRx, Yb, C_Main, 1.0)
                        PicLine(lLx, ToSY(0), RRx, ToSY(0), C_Main, 1.0)
                        PicLine(lLx, Yb, RRx, Yb, C_Main, 1.0)
                    End If

                Case 7
                    ' Type 7 draws faces only from beam level down to _drYmin, plus a top line at
                    ' model y 0 and a silver base line. At the last support the right face starts
                    ' at the beam top, since YtL is also model y 0.
                    If i = 0 Then
                        PicLine(lx, YtL, lx, _drYmin, C_Main, 1.0)
                        PicLine(rx, YbR, rx, _drYmin, C_Main, 1.0)
                    ElseIf i = Span_Num Then
                        PicLine(rx, YtL, rx, _drYmin, C_Main, 1.0)
                        PicLine(lx, YbL, lx, _drYmin, C_Main, 1.0)
                    Else
                        PicLine(lx, YbL, lx, _drYmin, C_Main, 1.0)
                        PicLine(rx, YbR, rx, _drYmin, C_Main, 1.0)
                    End If
                    PicLine(lx, YtL, rx, YtL, C_Main, 1.0)
                    PicLine(lx, _drYmin, rx, _drYmin, C_Oth, 1.0)
            End Select
        Next
    End Sub

    Private Sub Draw_Select_Canvas()
        ' Tab index 1 boxes the current support; every other tab boxes the current span.
        Dim idxTab As Integer = tabMain.SelectedIndex

        If idxTab = 1 Then
            Dim l As Double, r As Double
            ' A type 6 support gets a fixed 10 px box around its node centre instead of its
            ' face-to-face width widened by 5 px on each side.
            If Support_List(_currentSupport).A_Type = 6 Then
                Dim x = ToSX(MX_Node(_currentSupport))
                l = x - 5 : r = x + 5
            Else
                l = ToSX(MXL_Node(_currentSupport)) - 5
                r = ToSX(MXR_Node(_currentSupport)) + 5
            End If
            ' The box overshoots the drawing band by 10 px at each end.
            PicRect(l, CDbl(_drYmax) - 10, r, CDbl(_drYmin) + 10, Brushes.Silver, 1)
        Else

            ' An out-of-range span, such as 0, draws nothing; this also keeps MX_Node from being
            ' read at -1.
            If _currentSpan < 1 OrElse _currentSpan > Span_Num Then Return
            ' The span box runs between node centres, inset 5 px on each side.
            Dim l As Double = ToSX(MX_Node(_currentSpan - 1)) + 5
            Dim r As Double = ToSX(MX_Node(_currentSpan)) - 5
            PicRect(l, CDbl(_drYmax) - 10, r, CDbl(_drYmin) + 10, Brushes.Silver, 1)
        End If

    End Sub

    ' =========================================================
    ' DRAW BAR MBB / ABB / MTB / ATB
    ' =========================================================
    Private Sub Draw_Bar_MBB_Canvas()
        ' Draw existing bars from List (regardless of UI visibility)
        For i = 1 To Bar_Main_Bottom_Num
            ' Bar_Main_Bottom_List is read from index 1. Each bar starts 10 px past its start node
            ' centre and ends either at the first sub-point of its end span or 10 px short of the
            ' end node centre. It is drawn 4 px from the soffit of span ns+1, the span to the
            ' right of the start node.
            Dim ns As Integer = Bar_Main_Bottom_List(i).D_SNode
            Dim ne As Integer = Bar_Main_Bottom_List(i).E_ENode
            Dim l1 As Double = ToSX(MX_Node(ns)) + 10
            Dim l2 As Double
            ' When the end span has sub-points, the bar stops at the first one, measured from the
            ' previous node; for example, MX_Node(ne-1) = 6.0 and B_X = 1.5 end the bar at 7.5.
            ' The ne >= 1 test keeps Span_List(0) from being read.
            If ne >= 1 AndAlso Span_List(ne).D_SubPoint_Num > 0 Then
                l2 = ToSX(MX_Node(ne - 1) + SubPoint_List(ne, 1).B_X)
            Else
                l2 = ToSX(MX_Node(ne)) - 10
            End If
            ' The whole bar is drawn at the depth of its first span, even when later spans are
            ' deeper.
            Dim y As Double = ToSY(-SpanH(ns + 1)) - 4
            PicLine(l1, y, l2, y, Brushes.DarkOrange, 1)
        Next
        ' Draw live preview from UI
        If cboMBB_SNode.Items.Count = 0 Then Return
        Dim s = cboMBB_SNode.SelectedIndex
        Dim e = cboMBB_ENode.SelectedIndex
        If s < 0 OrElse e < 0 Then Return
        Dim ll As Double = ToSX(MX_Node(s)) + 10
        Dim lr As Double
        If e >= 1 AndAlso Span_List(e).D_SubPoint_Num > 0 Then
            lr = ToSX(MX_Node(e - 1) + SubPoint_List(e, 1).B_X)
        Else
            lr = ToSX(MX_Node(e)) - 10
        End If
        Dim yl As Double = ToSY(-SpanH(s + 1)) - 4
        PicLine(ll, yl, lr, yl, Brushes.OrangeRed, 3)
    End Sub

    Private Sub Draw_Bar_ABB_Canvas()
        ' Draw existing bars from List
        For i = 1 To Bar_Add_Bottom_Num
            ' Additional bottom bars are placed in a layer by D_Loc: 1, 2 and any other value give
            ' offsets of 4, 8 and 12 px from the soffit of span sn+1.
            Dim bi = Bar_Add_Bottom_List(i)
            Dim sn = bi.E_SNode : Dim en = bi.G_ENode
            ' Start type 1 begins one eighth of the next span's clear length inside the right
            ' face; for example, face 0.2 and clear span 4.0 give 0.7. Type 2 begins at the left
            ' face, and any other type at the right face.
            Dim ls As Decimal = If(bi.F_SType = 1, MXR_Node(sn) + MX_ClearSpan(sn + 1) / 8D, If(bi.F_SType = 2, MXL_Node(sn), MXR_Node(sn)))
            ' The end mirrors the start: type 1 stops one eighth of span en's clear length before
            ' the left face of node en, type 2 stops at the right face, and any other type at the
            ' left face.
            Dim re As Decimal = If(bi.H_EType = 1, MXL_Node(en) - MX_ClearSpan(en) / 8D, If(bi.H_EType = 2, MXR_Node(en), MXL_Node(en)))
            Dim y As Double = If(bi.D_Loc = 1, ToSY(-SpanH(sn + 1)) - 4,
                 If(bi.D_Loc = 2, ToSY(-SpanH(sn + 1)) - 8,
                             ToSY(-SpanH(sn + 1)) - 12))
            PicLine(ToSX(ls), y, ToSX(re), y, Brushes.DarkOrange, 1)
        Next
        If cboABB_SNode.Items.Count = 0 Then Return
        ' The preview clamps an unselected node combo to 0 instead of returning. An unselected
        ' layer or type combo yields 0 and falls to the default branch: right face at the start,
        ' left face at the end and the 12 px layer.
        Dim sn2 As Integer = Math.Max(0, cboABB_SNode.SelectedIndex)
        Dim en2 As Integer = Math.Max(0, cboABB_ENode.SelectedIndex)
        Dim loc As Integer = cboABB_Loc.SelectedIndex + 1
        Dim st As Integer = cboABB_SType.SelectedIndex + 1
        Dim et As Integer = cboABB_EType.SelectedIndex + 1
        Dim cs1 As Decimal = MX_ClearSpan(sn2 + 1)
        Dim cs2 As Decimal = MX_ClearSpan(en2)
        Dim ls2 As Decimal = If(st = 1, MXR_Node(sn2) + cs1 / 8D, If(st = 2, MXL_Node(sn2), MXR_Node(sn2)))
        Dim re2 As Decimal = If(et = 1, MXL_Node(en2) - cs2 / 8D, If(et = 2, MXR_Node(en2), MXL_Node(en2)))
        Dim yy As Double = If(loc = 1, ToSY(-SpanH(sn2 + 1)) - 4,
               If(loc = 2, ToSY(-SpanH(sn2 + 1)) - 8,
                           ToSY(-SpanH(sn2 + 1)) - 12))
        PicLine(ToSX(ls2), yy, ToSX(re2), yy, Brushes.OrangeRed, 3)
    End Sub

    Private Sub Draw_Bar_MTB_Canvas()
        ' Draw existing bars from List
        For i = 1 To Bar_Main_Top_Num
            ' Main top bars use the same end rules as main bottom bars, but sit at a fixed 4 px
            ' from model y 0, so they do not follow span depth.
            Dim ns = Bar_Main_Top_List(i).D_SNode : Dim ne = Bar_Main_Top_List(i).E_ENode
            Dim l1 As Double = ToSX(MX_Node(ns)) + 10
            Dim l2 As Double
            If ne >= 1 AndAlso Span_List(ne).D_SubPoint_Num > 0 Then
                l2 = ToSX(MX_Node(ne - 1) + SubPoint_List(ne, 1).B_X)
            Else
                l2 = ToSX(MX_Node(ne)) - 10
            End If
            Dim y As Double = ToSY(0) + 4
            PicLine(l1, y, l2, y, Brushes.DarkOrange, 1)
        Next
        If cboMTB_SNode.Items.Count = 0 Then Return
        Dim s = cboMTB_SNode.SelectedIndex
        Dim e = cboMTB_ENode.SelectedIndex
        If s < 0 OrElse e < 0 Then Return
        Dim ll As Double = ToSX(MX_Node(s)) + 10
        Dim lr As Double
        If e >= 1 AndAlso Span_List(e).D_SubPoint_Num > 0 Then
            lr = ToSX(MX_Node(e - 1) + SubPoint_List(e, 1).B_X)
        Else
            lr = ToSX(MX_Node(e)) - 10
        End If
        Dim yl As Double = ToSY(0) + 4
        PicLine(ll, yl, lr, yl, Brushes.OrangeRed, 3)
    End Sub

    Private Sub Draw_Bar_ATB_Canvas()
        ' Draw existing bars from List
        For i = 1 To Bar_Add_Top_Num
            Dim ba = Bar_Add_Top_List(i)
            Dim sn = ba.E_SNode : Dim en = ba.G_ENode
            ' The divisor depends on layer: 1 gives 3, 2 gives 4 and 3 gives 5. For example, a 6.0
            ' clear span extends 2.0 past the face in layer 1 and 1.2 in layer 3.
            Dim dv = If(ba.D_Loc = 2, 4, If(ba.D_Loc = 3, 5, 3))
            Dim ls As Decimal = MX_Node(sn)
            Dim re As Decimal = MX_Node(en)
            ' Without type 1 the ends sit at node centres. Type 1 extends outward, into span sn to
            ' the left of the start node and span en+1 to the right of the end node.
            If ba.F_SType = 1 Then ls = MXL_Node(sn) - MX_ClearSpan(sn) / dv
            If ba.H_EType = 1 Then re = MXR_Node(en) + MX_ClearSpan(en + 1) / dv
            Dim y As Double = If(ba.D_Loc = 1, ToSY(0) + 4,
                 If(ba.D_Loc = 2, ToSY(0) + 8,
                             ToSY(0) + 12))
            PicLine(ToSX(ls), y, ToSX(re), y, Brushes.DarkOrange, 1)
        Next
        If cboATB_SNode.Items.Count = 0 Then Return
        Dim s = cboATB_SNode.SelectedIndex
        Dim e = cboATB_ENode.SelectedIndex
        If s < 0 OrElse e < 0 Then Return
        Dim loc = cboATB_Loc.SelectedIndex + 1
        Dim st = cboATB_SType.SelectedIndex + 1
        Dim et = cboATB_EType.SelectedIndex + 1
        ' The preview applies the same rules but needs both node combos selected. An unselected
        ' layer combo gives loc 0, which takes divisor 3 but the 12 px offset.
        Dim csL As Decimal = MX_ClearSpan(s)
        Dim csR As Decimal = MX_ClearSpan(e + 1)
        Dim d As Integer = If(loc = 2, 4, If(loc = 3, 5, 3))
        Dim ls2 As Decimal = MX_Node(s)
        Dim re2 As Decimal = MX_Node(e)
        If st = 1 Then ls2 = MXL_Node(s) - csL / d
        If et = 1 Then re2 = MXR_Node(e) + csR / d
        Dim yy As Double
        Select Case loc
            Case 1
                yy = ToSY(0) + 4
            Case 2
                yy = ToSY(0) + 8
            Case Else
                yy = ToSY(0) + 12
        End Select
        PicLine(ToSX(ls2), yy, ToSX(re2), yy, Brushes.OrangeRed, 3)
    End Sub


    ' =========================================================
    ' MOUSE CLICK ON MODEL CANVAS -> SELECT SPAN / SUPPORT
    ' =========================================================
    Private Sub picModel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Clicks are ignored until spans exist; the x position is taken in canvas coordinates so
        ' it can be compared with ToSX results.
        If Span_Num = 0 Then Return
        Dim pos = e.GetPosition(picModel)
        Dim mx As Decimal = CDec(pos.X)
        Dim idxTab As Integer = tabMain.SelectedIndex

        ' On the support tab, each support's hit window reaches half a span length either side of
        ' its centre, with support 0 using span 1. The loop returns on the first hit, so the
        ' lower-numbered support wins where windows overlap.
        If idxTab = 1 Then
            For i = 0 To Span_Num
                Dim sx As Decimal = CDec(ToSX(MX_Node(i)))
                ' The half length is multiplied by _drScale so it can be compared with screen x.
                Dim w As Decimal = CDec(If(i > 0, Span_List(i).A_Lenght, Span_List(1).A_Lenght) / 2D * _drScale)
                If mx >= sx - w AndAlso mx <= sx + w Then
                    _currentSupport = i : Return_Support_Info() : Draw_Model_Canvas() : Return
                End If
            Next
        Else
            ' On other tabs, a click strictly between the centres of nodes i-1 and i selects span
            ' i and support i-1, and a click exactly on a centre selects nothing. Tabs 0, 6 and 7
            ' refresh their panels, and other tabs only redraw.
            For i = 1 To Span_Num
                Dim sx1 As Decimal = CDec(ToSX(MX_Node(i - 1))) : Dim sx2 As Decimal = CDec(ToSX(MX_Node(i)))
                If mx > sx1 AndAlso mx < sx2 Then
                    _currentSpan = i : _currentSupport = i - 1
                    Select Case idxTab
                        Case 0 : Return_Span_Info()
                        Case 6 : Return_Stirrup_Info()
                        Case 7 : Return_SubPoint_Info() : ReList_SubPoint()
                    End Select
                    Draw_Model_Canvas() : Exit For
                End If
            Next
        End If


    End Sub

    ' =========================================================
    ' SAVE / CANCEL
    ' =========================================================
    ' Helper: check span i có thanh MBB (main bottom) phủ không
    Private Function IsSpanCoveredByMBB(spanIdx As Integer) As Boolean
        ' Span k lies between nodes k-1 and k, so a bar covers it when it starts at or before node
        ' k-1 and ends at or after node k; a bar from 0 to 2 covers spans 1 and 2 but not 3.
        For b = 1 To Bar_Main_Bottom_Num
            If Bar_Main_Bottom_List(b).D_SNode <= spanIdx - 1 AndAlso
               Bar_Main_Bottom_List(b).E_ENode >= spanIdx Then Return True
        Next
        Return False
    End Function

    ' Helper: check span i có thanh MTB (main top) phủ không
    Private Function IsSpanCoveredByMTB(spanIdx As Integer) As Boolean
        For b = 1 To Bar_Main_Top_Num
            ' For integer nodes, the strict < is the same test as <= spanIdx-1 in the bottom
            ' check.
            If Bar_Main_Top_List(b).D_SNode < spanIdx AndAlso
               Bar_Main_Top_List(b).E_ENode >= spanIdx Then Return True
        Next
        Return False
    End Function

    Private Sub btnLuu_Click(sender As Object, e As RoutedEventArgs)
        Dim refSpan As Integer

        ' Saving stops at the first span lacking a bottom main bar, then at the first lacking a
        ' top main bar, and names that span. Nothing is copied or collected until both checks
        ' pass.
        For c = 1 To Span_Num
            If Not IsSpanCoveredByMBB(c) Then
                MessageBox.Show(String.Format("Nhịp {0} chưa có thép chính đáy. Vui lòng bổ sung trước khi lưu.", c), "Thiếu thép chính đáy", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
        Next

        For g = 1 To Span_Num
            If Not IsSpanCoveredByMTB(g) Then
                MessageBox.Show(String.Format("Nhịp {0} chưa có thép chính mũ. Vui lòng bổ sung trước khi lưu.", g), "Thiếu thép chính mũ", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
        Next

        ' The stirrup settings of the current span are copied to every span, itself included, so
        ' the values on screen become the setting for all spans.
        refSpan = _currentSpan
        For j = 1 To Span_Num
            Stirrup_List(j).B_Fi = Stirrup_List(refSpan).B_Fi
            Stirrup_List(j).C_Distr_Type = Stirrup_List(refSpan).C_Distr_Type
            Stirrup_List(j).D_A1 = Stirrup_List(refSpan).D_A1
            Stirrup_List(j).E_A2 = Stirrup_List(refSpan).E_A2
            Stirrup_List(j).F_Type_ID = Stirrup_List(refSpan).F_Type_ID
        Next

        ' The flange settings of span 1 are copied to spans 2 through Span_Num.
        For j = 2 To Span_Num
            Span_List(j).C_Slab.A_Left.A_Enable = Span_List(1).C_Slab.A_Left.A_Enable
            Span_List(j).C_Slab.A_Left.B_Hf = Span_List(1).C_Slab.A_Left.B_Hf
            Span_List(j).C_Slab.A_Left.C_Cf = Span_List(1).C_Slab.A_Left.C_Cf
            Span_List(j).C_Slab.B_Right.A_Enable = Span_List(1).C_Slab.B_Right.A_Enable
            Span_List(j).C_Slab.B_Right.B_Hf = Span_List(1).C_Slab.B_Right.B_Hf
            Span_List(j).C_Slab.B_Right.C_Cf = Span_List(1).C_Slab.B_Right.C_Cf
        Next

        ' Collection runs after the copying so the result includes the propagated values.
        ' DialogResult True then signals the caller to read ResultData.
        CollectFromGlobals()
        ResultData = _data
        DialogResult = True
        Close()
    End Sub

    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        ' Cancel sets DialogResult False without collecting anything into ResultData.
        DialogResult = False
        Close()
    End Sub

    ' =========================================================
    ' HELPERS
    ' =========================================================
    Private Sub SelectComboByValue(cbo As ComboBox, value As String)
        ' ItemsSource must be a sequence of strings. The first item equal to value is selected, so
        ' duplicates resolve to the earliest one, and no match leaves the selection as it was.
        If cbo.ItemsSource Is Nothing Then Return
        Dim idx As Integer? = CType(cbo.ItemsSource, IEnumerable(Of String)) _
            .Select(Function(s, i) New With {Key s, Key i}) _
            .FirstOrDefault(Function(x) x.s = value)?.i
        If idx.HasValue Then cbo.SelectedIndex = idx.Value
    End Sub

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and Friend
    ''' makes them reachable from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents lblBeamKey As TextBlock
    Friend WithEvents lblStory As TextBlock
    Friend WithEvents lblCurrentSpan As TextBlock
    Friend WithEvents txtSPAN_Quantity As TextBox
    Friend WithEvents txtSPAN_L As TextBox
    Friend WithEvents txtSPAN_B As TextBox
    Friend WithEvents txtSPAN_H As TextBox
    Friend WithEvents txtSPAN_Dx As TextBox
    Friend WithEvents cboSPAN_BarCapacity As ComboBox
    Friend WithEvents butSPAN_ApplyToAfter As Button
    Friend WithEvents butSPAN_ApplyToAll As Button
    Friend WithEvents cboSLAB_Type As ComboBox
    Friend WithEvents lblSLAB_Hf1 As TextBlock

End Class
End Namespace
