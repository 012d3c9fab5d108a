' Draws a 2D elevation of a continuous beam on a WPF canvas and lets the user pick a support or a
' span by clicking on it. CalcDrawTransform fits the real model into the canvas and stores a scale
' and an origin in the _dr fields. The model is the node positions in MXL_Node, MX_Node and
' MXR_Node plus the section heights. ToSX and ToSY then use those fields for every shape.
' Draw_Model_Canvas is the single redraw path: it clears the canvas, recomputes the transform,
' draws spans, supports and the selection box, then overlays the bars for the active tab. The
' resize and click handlers both end in Draw_Model_Canvas, so _currentSpan and _currentSupport
' must be set before it runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports vallavan.molSYS_MODULE
Imports vallavan.molSYS_VAR
Imports Visibility = System.Windows.Visibility

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

#If False Then ' fields the XAML generates (the build takes those)
    ''' <summary>
    ''' Inside #If False these declarations are not compiled. The drawing code relies on
    ''' XAML-generated fields with these names, and also on the cboMBB, cboABB and cboATB node and
    ''' location combos.
    ''' </summary>
    Friend WithEvents picModel As System.Windows.Controls.Canvas
    Friend WithEvents tabMain As System.Windows.Controls.TabControl
    Friend WithEvents cboABB_SType As System.Windows.Controls.ComboBox
    Friend WithEvents cboABB_EType As System.Windows.Controls.ComboBox
    Friend WithEvents cboMTB_SNode As System.Windows.Controls.ComboBox
    Friend WithEvents cboMTB_ENode As System.Windows.Controls.ComboBox
    Friend WithEvents cboATB_SType As System.Windows.Controls.ComboBox
    Friend WithEvents cboATB_EType As System.Windows.Controls.ComboBox
#End If


    ''' <summary>
    ''' Computes _drScale, _drXo, _drYo and the band limits _drYmax and _drYmin. Real Y is 0 at the
    ''' beam top and negative downward, down to the deepest span section. The scale is the smaller
    ''' of the width fit and the height fit, so the whole beam fits both ways. Example: a 1000×400
    ''' canvas, total length 18000 and max depth 600 give min(900/18000, 320/600) = 0.05.
    ''' </summary>
    Private Sub CalcDrawTransform(canvasW As Double, canvasH As Double)
        Dim marginX As Decimal = 50D, marginY As Decimal = 20D

        ' Length from the left face of support 0 to the right face of the last support. When it is
        ' zero or negative the method returns early and the previous _dr values stay in effect.
        Dim totalRealW As Decimal = MXR_Node(Span_Num) - MXL_Node(0)
        If totalRealW <= 0 Then Exit Sub

        ' Tìm chiều cao dầm max (trên và dưới trục)
        Dim maxH As Decimal = 0
        ' Spans are indexed 1..Span_Num, while supports and nodes are indexed 0..Span_Num.
        For i As Integer = 1 To Span_Num
            If Span_List(i).B_Section.B_H > maxH Then maxH = Span_List(i).B_Section.B_H
        Next
        Dim realYmax As Decimal = 0                        ' mép TRÊN dầm (trên trục)
        Dim realYmin As Decimal = -maxH                    ' mép DƯỚI dầm (dưới trục)
        ' When every span has zero depth, a fallback depth of 400 keeps the height divisor
        ' non-zero.
        If Math.Abs(realYmax - realYmin) < 1 Then realYmin = -400
        Dim realTotalH As Decimal = Math.Abs(realYmax - realYmin) ' tổng chiều cao vẽ

        ' The horizontal margin is counted twice, once per side. The vertical margin is counted
        ' four times, leaving room for the bands that _drYmax and _drYmin add above and below the
        ' beam.
        _drScale = Math.Min(
            (CDec(canvasW) - 2 * marginX) / totalRealW,
            (CDec(canvasH) - 4 * marginY) / realTotalH)
        ' Guards against a zero or negative scale when the canvas is smaller than its margins.
        If _drScale <= 0 Then _drScale = 1

        ' Origin X is shifted by support 0's C_Dx in pixels, so all real X values are drawn
        ' relative to that offset.
        _drXo = marginX + Support_List(0).B_Section.C_Dx * _drScale
        ' Centres the beam depth vertically: the midpoint of 0 and realYmin maps to canvasH/2.
        ' Example: canvasH 400, depth 600 and scale 0.5 give _drYo = 200 − 150 = 50, so the top is
        ' drawn at 50 and the bottom at 350.
        _drYo = CDec(canvasH) / 2D + (realYmax + realYmin) * _drScale / 2D

        ' Despite the names, _drYmax is the smaller screen y, one margin above the beam top.
        ' _drYmin is the larger screen y, one margin below the deepest bottom. In the example
        ' above they are 30 and 370; supports, sub points and the selection box span this band.
        _drYmax = _drYo - realYmax * _drScale - marginY
        _drYmin = _drYo - realYmin * _drScale + marginY
    End Sub

    ''' <summary>
    ''' Linear map from real X to canvas pixels using the stored origin and scale.
    ''' </summary>
    Private Function ToSX(X As Decimal) As Double
        Return CDbl(_drXo + X * _drScale)
    End Function

    ''' <summary>
    ''' Subtracts because canvas y grows downward while real Y grows upward.
    ''' </summary>
    Private Function ToSY(Y As Decimal) As Double
        Return CDbl(_drYo - Y * _drScale)
    End Function


    ''' <summary>
    ''' Each Pic helper appends a new shape to picModel. Shapes are only removed by Children.Clear
    ''' in Draw_Model_Canvas.
    ''' </summary>
    Private Sub PicLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, color As Brush, thick As Double)
        Dim line As New Line With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2}
        line.Stroke = color
        line.StrokeThickness = thick
        picModel.Children.Add(line)
    End Sub

    ''' <summary>
    ''' Normalises the corners so the two points may come in any order. The fill is transparent so
    ''' shapes underneath stay visible.
    ''' </summary>
    Private Sub PicRect(x1 As Double, y1 As Double, x2 As Double, y2 As Double, color As Brush, thick As Double)
        Dim left = Math.Min(x1, x2), top = Math.Min(y1, y2)
        Dim rect As New Rectangle With {
        .Width = Math.Abs(x1 - x2), .Height = Math.Abs(y1 - y2),
        .Stroke = color, .StrokeThickness = thick,
        .Fill = Brushes.Transparent
    }
        Canvas.SetLeft(rect, left) : Canvas.SetTop(rect, top)
        picModel.Children.Add(rect)
    End Sub

    ''' <summary>
    ''' x and y give the top-left corner of the text block, not its centre.
    ''' </summary>
    Private Sub PicText(text As String, x As Double, y As Double, color As Brush)
        Dim tb As New TextBlock With {.Text = text, .Foreground = color, .FontSize = 11}
        Canvas.SetLeft(tb, x)
        Canvas.SetTop(tb, y)
        picModel.Children.Add(tb)
    End Sub

    ''' <summary>
    ''' Draws a 20-pixel black disc centred on (x, y), with the label in white roughly centred
    ''' inside it.
    ''' </summary>
    Private Sub PicAxisLabel(x As Double, y As Double, label As String)
        ' Vòng tròn nhỏ
        Dim circle As New Ellipse With {.Width = 20, .Height = 20, .Fill = Brushes.Black, .Stroke = Brushes.Blue, .StrokeThickness = 1}
        Canvas.SetLeft(circle, x - 10)
        Canvas.SetTop(circle, y - 10)
        picModel.Children.Add(circle)
        ' Nhãn text
        Dim tb As New TextBlock With {.Text = label, .Foreground = Brushes.White, .FontSize = 9}
        Canvas.SetLeft(tb, x - 5)
        Canvas.SetTop(tb, y - 7)
        picModel.Children.Add(tb)
    End Sub

    ''' <summary>
    ''' Redraws because the transform depends on ActualWidth and ActualHeight.
    ''' </summary>
    Private Sub picModel_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Order matters: the transform must be computed before any ToSX or ToSY call. Later shapes
    ''' also stack on top of earlier ones, so the bar overlays sit above the outline.
    ''' </summary>
    Private Sub Draw_Model_Canvas()
        picModel.Children.Clear()
        If Span_Num = 0 Then Exit Sub

        Dim canvasW As Double = picModel.ActualWidth
        Dim canvasH As Double = picModel.ActualHeight
        ' Also covers the state before layout, when ActualWidth and ActualHeight are still 0.
        If canvasW < 20 OrElse canvasH < 20 Then Exit Sub

        CalcDrawTransform(canvasW, canvasH)

        Draw_Span_Canvas()
        Draw_Support_Canvas()
        Draw_Select_Canvas()

        ' Tabs 2 to 5 show main bottom, additional bottom, main top and additional top bars; other
        ' tabs draw no bars.
        Select Case tabMain.SelectedIndex
            Case 2
                Draw_Bar_MBB_Canvas()
            Case 3
                Draw_Bar_ABB_Canvas()
            Case 4
                Draw_Bar_MTB_Canvas()
            Case 5
                Draw_Bar_ATB_Canvas()
        End Select
    End Sub

    ''' <summary>
    ''' Span i lies between nodes i−1 and i. Its edges run from the right face of the left support
    ''' to the left face of the right support, so they do not cross the supports.
    ''' </summary>
    Private Sub Draw_Span_Canvas()
        Dim yTopSpan As Double, yBottomSpan As Double
        Dim sxSpanLeft As Double, sxSpanRight As Double
        Dim X_SubPoint As Double
        For i As Integer = 1 To Span_Num
            sxSpanLeft = ToSX(MXR_Node(i - 1))
            sxSpanRight = ToSX(MXL_Node(i))
            yTopSpan = ToSY(0)
            yBottomSpan = ToSY(-Span_List(i).B_Section.B_H)
            PicLine(sxSpanLeft, yTopSpan, sxSpanRight, yTopSpan, Brushes.Lime, 1)
            PicLine(sxSpanLeft, yBottomSpan, sxSpanRight, yBottomSpan, Brushes.Lime, 1)

            For j As Integer = 1 To Span_List(i).D_SubPoint_Num
                ' Sub point X is an offset from the centre of the span's left node, not from the
                ' support face. The line crosses the whole band.
                X_SubPoint = ToSX(MX_Node(i - 1) + SubPoint_List(i, j).B_X)
                PicLine(X_SubPoint, _drYmin, X_SubPoint, _drYmax, Brushes.DodgerBlue, 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Makes two passes over supports 0..Span_Num. The first draws the centre line, a numbered
    ''' 20-pixel box at the top of the band and an optional axis bubble 20 pixels below the band.
    ''' The second draws an outline whose shape depends on A_Type.
    ''' </summary>
    Private Sub Draw_Support_Canvas()
        Dim sxSupport As Double

        For i As Integer = 0 To Span_Num
            sxSupport = ToSX((MXL_Node(i) + MXR_Node(i)) / 2D)
            PicLine(sxSupport, _drYmax, sxSupport, _drYmin, Brushes.DodgerBlue, 0.5)
            PicRect(sxSupport - 10, _drYmax, sxSupport + 10, _drYmax + 20, Brushes.Gray, 0.5)
            PicText(i.ToString(), sxSupport - 6, _drYmax + 2, Brushes.White)
            If Support_List(i).C_Axis_Label.B_Enable Then
                Dim lbl As String = Support_List(i).C_Axis_Label.A_Axis_Label
                ' A blank or whitespace label draws no bubble even when the label is enabled.
                If Not String.IsNullOrWhiteSpace(lbl) Then
                    PicAxisLabel(sxSupport, _drYmin + 20, lbl.Trim())
                End If
            End If
        Next

        Dim sxSupportLeft As Double
        Dim sxSupportRight As Double
        Dim ySpanTopLeft As Double
        Dim ySupportTopLeft As Double
        Dim ySupportTopRight As Double
        Dim ySpanTopRight As Double
        Dim ySupportBottomLeft As Double
        Dim ySupportBottomRight As Double
        Dim SpanLeftHeight As Decimal
        Dim SpanRightHeight As Decimal
        Dim SupportHeight As Decimal

        For i As Integer = 0 To Span_Num
            sxSupport = ToSX((MXL_Node(i) + MXR_Node(i)) / 2D)
            sxSupportLeft = ToSX(MXL_Node(i))
            sxSupportRight = ToSX(MXR_Node(i))
            ' SpanH is called with i and i+1 for the spans left and right of support i, including
            ' at i = 0 and i = Span_Num.
            SpanLeftHeight = SpanH(i)
            SpanRightHeight = SpanH(i + 1)
            SupportHeight = Support_List(i).B_Section.B_H
            ySpanTopLeft = ToSY(0)
            ySupportTopLeft = ToSY(-SpanLeftHeight)
            ySupportTopRight = ToSY(0)
            ySpanTopRight = ToSY(-SpanRightHeight)
            ySupportBottomLeft = ToSY(0)
            ySupportBottomRight = ToSY(-SupportHeight)

            Dim Brushcolor As SolidColorBrush = Brushes.Lime
            Dim Brushshadecolor As SolidColorBrush = Brushes.Silver
            ' Types not listed here get only the first-pass marks.
            Select Case Support_List(i).A_Type
                ' Types 1 and 2 draw a column through the full band. At an end support the outer
                ' face is one full-height line. Inner faces are split into a segment above the
                ' beam top and one below the adjacent span's bottom, leaving a gap where that span
                ' frames in.
                Case 1, 2
                    If i = 0 Then
                        PicLine(sxSupportLeft, _drYmax, sxSupportLeft, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportRight, ySupportTopRight, sxSupportRight, _drYmax, Brushcolor, 1)
                        PicLine(sxSupportRight, ySpanTopRight, sxSupportRight, _drYmin, Brushcolor, 1)
                    ElseIf i = Span_Num Then
                        PicLine(sxSupportRight, _drYmax, sxSupportRight, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportLeft, ySpanTopLeft, sxSupportLeft, _drYmax, Brushcolor, 1)
                        PicLine(sxSupportLeft, ySupportTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                    Else
                        PicLine(sxSupportLeft, ySpanTopLeft, sxSupportLeft, _drYmax, Brushcolor, 1)
                        PicLine(sxSupportLeft, ySupportTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportRight, ySupportTopRight, sxSupportRight, _drYmax, Brushcolor, 1)
                        PicLine(sxSupportRight, ySpanTopRight, sxSupportRight, _drYmin, Brushcolor, 1)
                    End If
                    PicLine(sxSupportLeft, _drYmax, sxSupportRight, _drYmax, Brushshadecolor, 1)
                    PicLine(sxSupportLeft, _drYmin, sxSupportRight, _drYmin, Brushshadecolor, 1)

                ' Type 3 only checks for i = 0; any other index is drawn as the right end. The
                ' outer face and the upper inner segment are silver, and the lower inner segment
                ' is lime.
                Case 3
                    ' Chi tiết hàng 0 hoặc cuối
                    If i = 0 Then
                        PicLine(sxSupportLeft, _drYmax, sxSupportLeft, _drYmin, Brushshadecolor, 1)
                        PicLine(sxSupportRight, ySupportTopRight, sxSupportRight, _drYmax, Brushshadecolor, 1)
                        PicLine(sxSupportRight, ySpanTopRight, sxSupportRight, _drYmin, Brushcolor, 1)
                    Else
                        PicLine(sxSupportRight, _drYmax, sxSupportRight, _drYmin, Brushshadecolor, 1)
                        PicLine(sxSupportLeft, ySpanTopLeft, sxSupportLeft, _drYmax, Brushcolor, 1)
                        PicLine(sxSupportLeft, ySupportTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                    End If
                    PicLine(sxSupportLeft, _drYmax, sxSupportRight, _drYmax, Brushshadecolor, 1)
                    PicLine(sxSupportLeft, _drYmin, sxSupportRight, _drYmin, Brushshadecolor, 1)

                ' Type 4 stays within the beam depth: a top line at Y=0 and a bottom line. The
                ' outer face is closed only at supports 0 and Span_Num.
                Case 4
                    Dim yZero As Double = ToSY(0)
                    If i = 0 Then
                        Dim yH2 As Double = ToSY(-SpanH(i + 1))
                        PicLine(sxSupportLeft, yZero, sxSupportRight, yZero, Brushcolor, 1)
                        PicLine(sxSupportLeft, yH2, sxSupportRight, yH2, Brushcolor, 1)
                        PicLine(sxSupportLeft, yZero, sxSupportLeft, yH2, Brushcolor, 1)
                    ElseIf i = Span_Num Then
                        Dim yH1 As Double = ToSY(-SpanH(i))
                        PicLine(sxSupportLeft, yZero, sxSupportRight, yZero, Brushcolor, 1)
                        PicLine(sxSupportLeft, yH1, sxSupportRight, yH1, Brushcolor, 1)
                        PicLine(sxSupportRight, yZero, sxSupportRight, yH1, Brushcolor, 1)
                    Else
                        Dim yH1 As Double = ToSY(-SpanH(i))
                        Dim yH2 As Double = ToSY(-SpanH(i + 1))
                        ' Screen y grows downward, so Max picks the deeper span's bottom. Example:
                        ' SpanH(i)=500 and SpanH(i+1)=700 make yRef equal yH2. Only the left face
                        ' then gets a step, from the 500 bottom down to yRef.
                        Dim yRef As Double = Math.Max(yH1, yH2)
                        PicLine(sxSupportLeft, yZero, sxSupportRight, yZero, Brushcolor, 1)
                        PicLine(sxSupportLeft, yRef, sxSupportRight, yRef, Brushcolor, 1)
                        If yH1 < yRef Then PicLine(sxSupportLeft, yH1, sxSupportLeft, yRef, Brushcolor, 1)
                        If yH2 < yRef Then PicLine(sxSupportRight, yH2, sxSupportRight, yRef, Brushcolor, 1)
                    End If

                ' Type 5 matches type 4 at the ends, but only i = 0 is special. Every other index
                ' closes the right face using SpanH(i).
                Case 5
                    Dim yZero As Double = ToSY(0)
                    If i = 0 Then
                        Dim yH2 As Double = ToSY(-SpanH(i + 1))
                        PicLine(sxSupportLeft, yZero, sxSupportRight, yZero, Brushcolor, 1)
                        PicLine(sxSupportLeft, yH2, sxSupportRight, yH2, Brushcolor, 1)
                        PicLine(sxSupportLeft, yZero, sxSupportLeft, yH2, Brushcolor, 1)
                    Else
                        Dim yH1 As Double = ToSY(-SpanH(i))
                        PicLine(sxSupportLeft, yZero, sxSupportRight, yZero, Brushcolor, 1)
                        PicLine(sxSupportLeft, yH1, sxSupportRight, yH1, Brushcolor, 1)
                        PicLine(sxSupportRight, yZero, sxSupportRight, yH1, Brushcolor, 1)
                    End If

                ' Type 6 at any non-zero index uses the last span's height, SpanH(Span_Num),
                ' rather than that of span i.
                Case 6
                    Dim sxSup1 As Double = ToSX(MXL_Node(i))
                    Dim sxSup2 As Double = ToSX(MXR_Node(i))
                    If i = 0 Then
                        Dim yLeft As Double = ToSY(-SpanH(1))
                        ' Chi tiết cột bên trái
                        PicLine(sxSup1, ToSY(0), sxSup1, yLeft, Brushcolor, 1)
                        PicLine(sxSup1, ToSY(0), sxSup2, ToSY(0), Brushcolor, 1)
                        PicLine(sxSup1, yLeft, sxSup2, yLeft, Brushcolor, 1)
                    Else
                        ' Chi tiết cột bên phải
                        Dim yRight As Double = ToSY(-SpanH(Span_Num))
                        PicLine(sxSup2, ToSY(0), sxSup2, yRight, Brushcolor, 1)
                        PicLine(sxSup1, ToSY(0), sxSup2, ToSY(0), Brushcolor, 1)
                        PicLine(sxSup1, yRight, sxSup2, yRight, Brushcolor, 1)
                    End If

                ' Type 7 only draws at or below the beam. Faces run down to the band bottom,
                ' starting from the adjacent span's bottom, or from the beam top at an end's outer
                ' face. It adds a top line at Y=0 and a silver line at the band bottom.
                Case 7

                    If i = 0 Then
                        PicLine(sxSupportLeft, ySpanTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportRight, ySpanTopRight, sxSupportRight, _drYmin, Brushcolor, 1)
                    ElseIf i = Span_Num Then
                        PicLine(sxSupportRight, ySpanTopLeft, sxSupportRight, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportLeft, ySupportTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                    Else
                        PicLine(sxSupportLeft, ySupportTopLeft, sxSupportLeft, _drYmin, Brushcolor, 1)
                        PicLine(sxSupportRight, ySpanTopRight, sxSupportRight, _drYmin, Brushcolor, 1)
                    End If
                    PicLine(sxSupportLeft, ySpanTopLeft, sxSupportRight, ySpanTopLeft, Brushcolor, 1)

                    PicLine(sxSupportLeft, _drYmin, sxSupportRight, _drYmin, Brushshadecolor, 1)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Outlines the current selection with a silver box that extends 10 pixels past the band at top
    ''' and bottom.
    ''' </summary>
    Private Sub Draw_Select_Canvas()
        Dim sxSupportLeft As Double, sxSupportRight As Double
        Select Case tabMain.SelectedIndex
            ' On tab 1 the box frames _currentSupport. Type 6 gets a 10-pixel box around the node
            ' centre; other types get the support width plus 5 pixels on each side.
            Case 1
                If Support_List(_currentSupport).A_Type = 6 Then
                    Dim sxSupport = ToSX(MX_Node(_currentSupport))
                    sxSupportLeft = sxSupport - 5
                    sxSupportRight = sxSupport + 5
                Else
                    sxSupportLeft = ToSX(MXL_Node(_currentSupport)) - 5
                    sxSupportRight = ToSX(MXR_Node(_currentSupport)) + 5
                End If
                PicRect(sxSupportLeft, _drYmax - 10, sxSupportRight, _drYmin + 10, Brushes.Silver, 1)
            ' On other tabs the box frames _currentSpan between node centres, inset 5 pixels. A
            ' span index outside 1..Span_Num draws nothing.
            Case Else
                Dim SpanLeft As Integer = _currentSpan - 1
                Dim SpanRight As Integer = _currentSpan
                If _currentSpan < 1 OrElse _currentSpan > Span_Num Then Exit Sub
                Dim sxLeft = ToSX(MX_Node(SpanLeft))
                Dim sxRight = ToSX(MX_Node(SpanRight))
                sxSupportLeft = sxLeft + 5
                sxSupportRight = sxRight - 5
                PicRect(sxSupportLeft, _drYmax - 10, sxSupportRight, _drYmin + 10, Brushes.Silver, 1)
        End Select
    End Sub

    ''' <summary>
    ''' Draws each stored main bottom bar thin in dark orange. The bar currently set in the cboMBB
    ''' combos is then drawn thick in orange-red on top.
    ''' </summary>
    Private Sub Draw_Bar_MBB_Canvas()
        For i As Integer = 1 To Bar_Main_Bottom_Num
            Dim SNode As Integer = Bar_Main_Bottom_List(i).D_SNode
            Dim ENode As Integer = Bar_Main_Bottom_List(i).E_ENode
            ' A bar starts 10 pixels right of its start node centre. If the end span has sub
            ' points, it stops at that span's first sub point; otherwise it stops 10 pixels left
            ' of the end node centre.
            Dim dimLeft As Double = ToSX(MX_Node(SNode)) + 10
            Dim dimRight As Double
            If ENode >= 1 AndAlso Span_List(ENode).D_SubPoint_Num > 0 Then
                dimRight = ToSX(MX_Node(ENode - 1) + SubPoint_List(ENode, 1).B_X)
            Else
                dimRight = ToSX(MX_Node(ENode)) - 10
            End If
            ' Drawn 4 pixels above the bottom of span SNode + 1, the span just right of the start
            ' node, which places it inside the beam.
            Dim sy As Double = ToSY(-SpanH(SNode + 1)) - 4
            PicLine(dimLeft, sy, dimRight, sy, Brushes.DarkOrange, 1)
        Next

        If cboMBB_SNode.Items.Count = 0 Then Exit Sub
        ' Combo indices are used directly as node and span indices, so item order must follow node
        ' order from 0. No selection in either combo skips the preview.
        Dim svIdx As Integer = cboMBB_SNode.SelectedIndex
        Dim evIdx As Integer = cboMBB_ENode.SelectedIndex
        If svIdx < 0 OrElse evIdx < 0 Then Exit Sub

        Dim dimLeft2 As Double = ToSX(MX_Node(svIdx)) + 10
        Dim dimRight2 As Double
        If evIdx >= 1 AndAlso Span_List(evIdx).D_SubPoint_Num > 0 Then
            dimRight2 = ToSX(MX_Node(evIdx - 1) + SubPoint_List(evIdx, 1).B_X)
        Else
            dimRight2 = ToSX(MX_Node(evIdx)) - 10
        End If
        Dim syM As Double = ToSY(-SpanH(svIdx + 1)) - 4
        PicLine(dimLeft2, syM, dimRight2, syM, Brushes.OrangeRed, 3)
    End Sub

    ''' <summary>
    ''' Draws additional bottom bars, placing their ends by type code. Start type 1 is the start
    ''' support's right face plus one eighth of the next span's clear span; type 2 is its left face,
    ''' and any other code its right face. End type 1 is the end support's left face minus one
    ''' eighth of the preceding span's clear span. Example: a right face at 400 and a clear span of
    ''' 6000 give a start at 1150.
    ''' </summary>
    Private Sub Draw_Bar_ABB_Canvas()
        For i As Integer = 1 To Bar_Add_Bottom_Num
            Dim info = Bar_Add_Bottom_List(i)
            Dim sn = info.E_SNode, en = info.G_ENode
            Dim startX As Decimal
            Select Case info.F_SType
                Case 1 : startX = MXR_Node(sn) + MX_ClearSpan(sn + 1) / 8
                Case 2 : startX = MXL_Node(sn)
                Case Else : startX = MXR_Node(sn)
            End Select
            Dim endX As Decimal
            Select Case info.H_EType
                Case 1 : endX = MXL_Node(en) - MX_ClearSpan(en) / 8
                Case 2 : endX = MXR_Node(en)
                Case Else : endX = MXL_Node(en)
            End Select

            Dim sy As Double
            ' Layer 1, layer 2 or any other layer sits 4, 8 or 12 pixels above the bottom of span
            ' sn + 1.
            Select Case info.D_Loc
                Case 1 : sy = ToSY(-SpanH(sn + 1)) - 4
                Case 2 : sy = ToSY(-SpanH(sn + 1)) - 8
                Case Else : sy = ToSY(-SpanH(sn + 1)) - 12
            End Select
            PicLine(ToSX(startX), sy, ToSX(endX), sy, Brushes.DarkOrange, 1)
        Next

        If cboABB_SNode.Items.Count = 0 Then Exit Sub

        ' Unlike the other previews, a missing node selection is clamped to node 0 instead of
        ' skipping the preview. An unselected location or type combo yields code 0, which falls to
        ' Case Else.
        Dim svIdx As Integer = Math.Max(0, cboABB_SNode.SelectedIndex)
        Dim evIdx As Integer = Math.Max(0, cboABB_ENode.SelectedIndex)
        Dim ABB_Loc As Integer = cboABB_Loc.SelectedIndex + 1
        Dim ABB_STyp As Integer = cboABB_SType.SelectedIndex + 1
        Dim ABB_ETyp As Integer = cboABB_EType.SelectedIndex + 1
        Dim clearSpan1 As Decimal = MX_ClearSpan(svIdx + 1)
        Dim clearSpan2 As Decimal = MX_ClearSpan(evIdx)

        Dim startX2 As Decimal
        Select Case ABB_STyp
            Case 1 : startX2 = MXR_Node(svIdx) + clearSpan1 / 8
            Case 2 : startX2 = MXL_Node(svIdx)
            Case Else : startX2 = MXR_Node(svIdx)
        End Select
        Dim endX2 As Decimal
        Select Case ABB_ETyp
            Case 1 : endX2 = MXL_Node(evIdx) - clearSpan2 / 8
            Case 2 : endX2 = MXR_Node(evIdx)
            Case Else : endX2 = MXL_Node(evIdx)
        End Select

        Dim syM As Double
        Select Case ABB_Loc
            Case 1 : syM = ToSY(-SpanH(svIdx + 1)) - 4
            Case 2 : syM = ToSY(-SpanH(svIdx + 1)) - 8
            Case Else : syM = ToSY(-SpanH(svIdx + 1)) - 12
        End Select
        PicLine(ToSX(startX2), syM, ToSX(endX2), syM, Brushes.OrangeRed, 3)
    End Sub

    ''' <summary>
    ''' Works like the main bottom bars, except every bar is drawn 4 pixels below the beam top.
    ''' </summary>
    Private Sub Draw_Bar_MTB_Canvas()
        For i As Integer = 1 To Bar_Main_Top_Num
            Dim SNode As Integer = Bar_Main_Top_List(i).D_SNode
            Dim ENode As Integer = Bar_Main_Top_List(i).E_ENode
            Dim dimLeft As Double = ToSX(MX_Node(SNode)) + 10
            Dim dimRight As Double
            If ENode >= 1 AndAlso Span_List(ENode).D_SubPoint_Num > 0 Then
                dimRight = ToSX(MX_Node(ENode - 1) + SubPoint_List(ENode, 1).B_X)
            Else
                dimRight = ToSX(MX_Node(ENode)) - 10
            End If
            Dim sy As Double = ToSY(0) + 4
            PicLine(dimLeft, sy, dimRight, sy, Brushes.DarkOrange, 1)
        Next

        If cboMTB_SNode.Items.Count = 0 Then Exit Sub
        Dim svIdx As Integer = cboMTB_SNode.SelectedIndex
        Dim evIdx As Integer = cboMTB_ENode.SelectedIndex
        If svIdx < 0 OrElse evIdx < 0 Then Exit Sub

        Dim dimLeft2 As Double = ToSX(MX_Node(svIdx)) + 10
        Dim dimRight2 As Double
        If evIdx >= 1 AndAlso Span_List(evIdx).D_SubPoint_Num > 0 Then
            dimRight2 = ToSX(MX_Node(evIdx - 1) + SubPoint_List(evIdx, 1).B_X)
        Else
            dimRight2 = ToSX(MX_Node(evIdx)) - 10
        End If
        Dim syM As Double = ToSY(0) + 4
        PicLine(dimLeft2, syM, dimRight2, syM, Brushes.OrangeRed, 3)
    End Sub

    ''' <summary>
    ''' Additional top bars run from node centre to node centre by default. A type 1 end extends
    ''' past the support face into the adjacent span by that span's clear span divided by denom.
    ''' </summary>
    Private Sub Draw_Bar_ATB_Canvas()
        For i As Integer = 1 To Bar_Add_Top_Num
            Dim info = Bar_Add_Top_List(i)
            Dim sn = info.E_SNode, en = info.G_ENode
            ' Layer 2 uses a quarter, layer 3 a fifth and any other layer a third. Example: a
            ' clear span of 6000 on layer 2 extends the bar 1500 past the face.
            Dim denom As Integer = If(info.D_Loc = 2, 4, If(info.D_Loc = 3, 5, 3))
            Dim startX As Decimal = MX_Node(sn)
            Dim endX As Decimal = MX_Node(en)
            If info.F_SType = 1 Then startX = MXL_Node(sn) - MX_ClearSpan(sn) / denom
            If info.H_EType = 1 Then endX = MXR_Node(en) + MX_ClearSpan(en + 1) / denom
            Dim sy As Double
            Select Case info.D_Loc
                Case 1 : sy = ToSY(0) + 4
                Case 2 : sy = ToSY(0) + 8
                Case Else : sy = ToSY(0) + 12
            End Select
            PicLine(ToSX(startX), sy, ToSX(endX), sy, Brushes.DarkOrange, 1)
        Next

        ' The edited bar follows the same rules, read from the cboATB combos. No selection in
        ' either node combo skips it.
        If cboATB_SNode.Items.Count = 0 Then Exit Sub

        Dim svIdx As Integer = cboATB_SNode.SelectedIndex
        Dim evIdx As Integer = cboATB_ENode.SelectedIndex
        If svIdx < 0 OrElse evIdx < 0 Then Exit Sub
        Dim ATB_Loc As Integer = cboATB_Loc.SelectedIndex + 1
        Dim ATB_STyp As Integer = cboATB_SType.SelectedIndex + 1
        Dim ATB_ETyp As Integer = cboATB_EType.SelectedIndex + 1

        Dim clearSpan1 As Decimal = MX_ClearSpan(svIdx)
        Dim clearSpan2 As Decimal = MX_ClearSpan(evIdx + 1)
        Dim denom2 As Integer
        Select Case ATB_Loc
            Case 2 : denom2 = 4
            Case 3 : denom2 = 5
            Case Else : denom2 = 3
        End Select

        Dim startX2 As Decimal = MX_Node(svIdx)
        Dim endX2 As Decimal = MX_Node(evIdx)
        If ATB_STyp = 1 Then startX2 = MXL_Node(svIdx) - clearSpan1 / denom2
        If ATB_ETyp = 1 Then endX2 = MXR_Node(evIdx) + clearSpan2 / denom2
        Dim sy2 As Double
        Select Case ATB_Loc
            Case 1 : sy2 = ToSY(0) + 4
            Case 2 : sy2 = ToSY(0) + 8
            Case Else : sy2 = ToSY(0) + 12
        End Select
        PicLine(ToSX(startX2), sy2, ToSX(endX2), sy2, Brushes.OrangeRed, 3)
    End Sub

    ''' <summary>
    ''' Hit-testing uses only the click's X coordinate.
    ''' </summary>
    Private Sub picModel_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If Span_Num = 0 Then Exit Sub
        Dim pt = e.GetPosition(picModel)
        Dim mx = CDec(pt.X)

        Select Case tabMain.SelectedIndex
            ' Each support's hit zone is centred on its node and reaches half of span i's length
            ' each way, using span 1 for support 0. Zones can overlap, and the loop takes the
            ' lowest matching index.
            Case 1
                For i As Integer = 0 To Span_Num
                    Dim smx = CDec(ToSX(MX_Node(i)))
                    Dim sw = CDec((If(i > 0, Span_List(i).A_Lenght, Span_List(1).A_Lenght) / 2D) * _drScale)
                    If mx >= smx - sw AndAlso mx <= smx + sw Then
                        _currentSupport = i
                        Return_Support_Info()
                        Draw_Model_Canvas()
                        Exit Sub
                    End If
                Next
            ' Picks the span whose node centres strictly enclose the click. A click exactly on a
            ' node centre, or outside the beam, selects nothing.
            Case Else
                For i As Integer = 1 To Span_Num
                    Dim smx1 = CDec(ToSX(MX_Node(i - 1)))
                    Dim smx2 = CDec(ToSX(MX_Node(i)))
                    If mx > smx1 AndAlso mx < smx2 Then
                        _currentSpan = i
                        _currentSupport = i - 1
                        ' VB Case blocks do not fall through, so tabs 2 to 5 only update the
                        ' selection and redraw. Only tabs 0, 6 and 7 refresh their panels.
                        Select Case tabMain.SelectedIndex
                            Case 0
                                Return_Span_Info()
                            Case 2
                            Case 3
                            Case 4
                            Case 5
                            Case 6
                                Return_Stirrup_Info()
                            Case 7
                                Return_SubPoint_Info()
                                ReList_SubPoint()
                        End Select
                        Draw_Model_Canvas()
                        Exit Sub
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Span spanIdx lies between nodes spanIdx−1 and spanIdx. It counts as covered when some main
    ''' bottom bar starts at or before its left node and ends at or after its right node.
    ''' </summary>
    Private Function IsSpanCoveredByMBB(spanIdx As Integer) As Boolean
        For i As Integer = 1 To Bar_Main_Bottom_Num
            If Bar_Main_Bottom_List(i).D_SNode <= spanIdx - 1 AndAlso Bar_Main_Bottom_List(i).E_ENode >= spanIdx Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Applies the same test to main top bars; for integers, D_SNode &lt; spanIdx is the same as
    ''' D_SNode &lt;= spanIdx − 1.
    ''' </summary>
    Private Function IsSpanCoveredByMTB(spanIdx As Integer) As Boolean
        For i As Integer = 1 To Bar_Main_Top_Num
            If Bar_Main_Top_List(i).D_SNode < spanIdx AndAlso Bar_Main_Top_List(i).E_ENode >= spanIdx Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
