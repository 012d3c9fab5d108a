' Draws CAD-style geometry given in world units onto a WPF Canvas, with Y pointing up, and keeps
' it redrawable at any zoom. Each public Draw method records the shape's extreme points in
' _allPoints. It then wraps its drawing in a closure that AddCommand stores and runs at once with
' the current scale and offsets. AutoSetView fits scale and offsets to the bounding box of those
' points, and RedrawAll then clears the canvas and replays every stored closure so all shapes
' follow the new view. Most shapes are paired with a transparent, slightly larger twin whose left
' click raises ShapeClicked with the caller's info string.
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows

Public Class CadCanvasHelper
    Private ReadOnly _canvas As Canvas
    ''' <summary>
    ''' Pixel gap that AutoSetView leaves on each side of the fitted drawing; it is 20 unless the
    ''' constructor is given another value.
    ''' </summary>
    Private _margin As Double
    ''' <summary>
    ''' Pixels per world unit; it starts at 1, so shapes drawn before any AutoSetView land at their
    ''' raw coordinates.
    ''' </summary>
    Private _scale As Double = 1.0
    ''' <summary>
    ''' Replay list in which each closure draws one shape from (scale, offsetX, offsetY), so the
    ''' view can change without callers repeating their calls.
    ''' </summary>
    Private _commands As New List(Of Action(Of Double, Double, Double))
    ''' <summary>
    ''' World points that bound the recorded shapes: two corners for lines, boxes and circles, one
    ''' anchor for text. AutoSetView reads only these.
    ''' </summary>
    Private _allPoints As New List(Of Point)
    ''' <summary>
    ''' Pixel translation added after scaling; _offsetY is measured from the canvas bottom because
    ''' TransformToCanvas flips Y.
    ''' </summary>
    Private _offsetX As Double = 0
    Private _offsetY As Double = 0
    ''' <summary>
    ''' Extra pixels of click tolerance added to hit regions; it is fixed in pixels and does not
    ''' scale with the drawing.
    ''' </summary>
    Private VungMoRong As Double = 10
    ''' <summary>
    ''' Raised with the info string passed at draw time (Nothing when omitted), or with a generated
    ''' description for text.
    ''' </summary>
    Public Event ShapeClicked(sender As Object, info As String)

    Public Sub New(canvas As Canvas, Optional margin As Double = 20)
        _canvas = canvas
        _margin = margin
    End Sub

    ''' <summary>
    ''' Empties the shapes, the replay list and the bounds together, so a later AutoSetView ignores
    ''' old geometry; scale and offsets are kept.
    ''' </summary>
    Public Sub ClearCanvas()
        _canvas.Children.Clear()
        _commands.Clear()
        _allPoints.Clear()
    End Sub

    ''' <summary>
    ''' Stores before drawing so the shape also appears in every later RedrawAll. The immediate draw
    ''' uses whatever view is current, which may be outdated until AutoSetView and RedrawAll run.
    ''' </summary>
    Private Sub AddCommand(drawAction As Action(Of Double, Double, Double))
        _commands.Add(drawAction)
        drawAction.Invoke(_scale, _offsetX, _offsetY)
    End Sub

    ''' <summary>
    ''' Clearing first matters because the replayed closures create new elements and hit regions;
    ''' without it each shape would be stacked twice. Call this after AutoSetView, which only
    ''' updates the numbers.
    ''' </summary>
    Public Sub RedrawAll()
        _canvas.Children.Clear()
        For Each action In _commands
            action.Invoke(_scale, _offsetX, _offsetY)
        Next
    End Sub

    ''' <summary>
    ''' Fits the bounding box of _allPoints into the canvas minus _margin on every side, keeping the
    ''' aspect ratio by taking the smaller axis scale. It reads ActualWidth and ActualHeight, which
    ''' WPF leaves at zero until the canvas has been laid out.
    ''' </summary>
    Public Sub AutoSetView()
        If _allPoints.Count = 0 Then Return
        Dim minX = _allPoints.Min(Function(p) p.X)
        Dim maxX = _allPoints.Max(Function(p) p.X)
        Dim minY = _allPoints.Min(Function(p) p.Y)
        Dim maxY = _allPoints.Max(Function(p) p.Y)
        Dim bbW = maxX - minX
        Dim bbH = maxY - minY
        ' Points on one horizontal or vertical line fit the non-zero axis only; a single point gives
        ' no extent at all, so scale falls back to 1 to avoid dividing by zero.
        If bbW <= 0 AndAlso bbH <= 0 Then
            _scale = 1
        ElseIf bbW <= 0 Then
            _scale = (_canvas.ActualHeight - 2 * _margin) / bbH
        ElseIf bbH <= 0 Then
            _scale = (_canvas.ActualWidth - 2 * _margin) / bbW
        Else
            _scale = Math.Min((_canvas.ActualWidth - 2 * _margin) / bbW, (_canvas.ActualHeight - 2 * _margin) / bbH)
        End If
        ' Centres the scaled box. For example, canvas 500x300, margin 20, box x 0..100, y 0..50
        ' gives scale min(460/100, 260/50) = 4.6, offsetX (500-460)/2 = 20 and offsetY (300-230)/2
        ' = 35. So x 0 maps to pixel 20 and y 0 to 300-35 = 265.
        _offsetX = (_canvas.ActualWidth - bbW * _scale) / 2 - minX * _scale
        _offsetY = (_canvas.ActualHeight - bbH * _scale) / 2 - minY * _scale
    End Sub

    ''' <summary>
    ''' Draws a segment with a filled arrowhead at each end, both pointing outward; arrowSize is in
    ''' pixels and does not scale with zoom.
    ''' </summary>
    Public Sub DrawLineWith2Arrows(
    x1 As Double, y1 As Double,
    x2 As Double, y2 As Double,
    color As Color,
    thickness As Double,
    Optional arrowSize As Double = 12,
    Optional inforCK As String = Nothing
)
        ' Both ends go into the bounds at call time, independent of any later view change.
        _allPoints.Add(New Point(x1, y1))
        _allPoints.Add(New Point(x2, y2))
        AddCommand(Sub(scale, ox, oy)
                       ' Tọa độ điểm đầu và điểm cuối chuyển về Canvas
                       Dim p1 = TransformToCanvas(x1, y1, scale, ox, oy)
                       Dim p2 = TransformToCanvas(x2, y2, scale, ox, oy)

                       ' 1. Vẽ đường thẳng
                       Dim line = New Line With {
            .X1 = p1.X, .Y1 = p1.Y,
            .X2 = p2.X, .Y2 = p2.Y,
            .Stroke = New SolidColorBrush(color),
            .StrokeThickness = thickness
        }
                       _canvas.Children.Add(line)

                       ' 2. Tính hướng vector của đường
                       Dim dx = p2.X - p1.X
                       ' Direction is taken in canvas pixels after the Y flip, so the arrowheads
                       ' line up with the line as drawn on screen.
                       Dim dy = p2.Y - p1.Y
                       Dim len = Math.Sqrt(dx * dx + dy * dy)
                       ' A zero-length segment has no direction; the line element is already
                       ' added, but the arrowheads and the hit region are skipped.
                       If len = 0 Then Exit Sub
                       dx /= len
                       dy /= len

                       ' 3. Vẽ 2 mũi tên
                       DrawArrowHead(p1.X, p1.Y, -dx, -dy, arrowSize, color) ' mũi tên ở đầu
                       DrawArrowHead(p2.X, p2.Y, dx, dy, arrowSize, color)   ' mũi tên ở cuối

                       ' 4. Thêm vùng click (giống hàm thường)
                       AddHitRegion(p1, p2, thickness, inforCK)
                   End Sub)
    End Sub

    ''' <summary>
    ''' Converts world to canvas: x scales and shifts right, and y scales and shifts up from the
    ''' bottom edge. E.g. with scale 2, offsets (10, 5) and canvas height 300, the point (3, 4) maps
    ''' to (16, 300 - 13 = 287).
    ''' </summary>
    Private Function TransformToCanvas(x As Double, y As Double, scale As Double, ox As Double, oy As Double) As Point
        Dim cx = ox + x * scale
        Dim cy = _canvas.ActualHeight - (oy + y * scale)
        Return New Point(cx, cy)
    End Function

    ''' <summary>
    ''' Builds a filled triangle whose tip is at (px, py) and whose base lies arrowSize back against
    ''' (dirX, dirY), which must be a unit vector. The perpendicular (-dirY, dirX) spreads the wings
    ''' 0.4 x arrowSize to each side: for arrowSize 12 and direction (1, 0) the wings sit at (px -
    ''' 12, py ± 4.8).
    ''' </summary>
    Private Sub DrawArrowHead(px As Double, py As Double, dirX As Double, dirY As Double, arrowSize As Double, color As Color)
        ' Tính vector vuông góc
        Dim perpX = -dirY
        Dim perpY = dirX

        ' Điểm đầu mũi tên
        Dim p0 = New Point(px, py)
        ' Điểm hai cánh
        Dim p1 = New Point(px - dirX * arrowSize + perpX * arrowSize * 0.4,
                       py - dirY * arrowSize + perpY * arrowSize * 0.4)
        Dim p2 = New Point(px - dirX * arrowSize - perpX * arrowSize * 0.4,
                       py - dirY * arrowSize - perpY * arrowSize * 0.4)

        ' Tạo Path mũi tên hình tam giác
        Dim geo = New StreamGeometry()
        ' The figure is filled and closed, so only the two wings need LineTo; the closing edge
        ' back to the tip is implied.
        Using ctx = geo.Open()
            ctx.BeginFigure(p0, True, True)
            ctx.LineTo(p1, True, False)
            ctx.LineTo(p2, True, False)
        End Using
        Dim arrowPath = New Path() With {
        .Data = geo,
        .Fill = New SolidColorBrush(color)
    }
        _canvas.Children.Add(arrowPath)
    End Sub

    ''' <summary>
    ''' Lays a transparent line over the visible one, VungMoRong pixels thicker, so clicks up to
    ''' VungMoRong/2 pixels (5 by default) beyond each side of the stroke still count. A Transparent
    ''' brush, unlike no brush, takes part in hit testing, and because it is added after the visible
    ''' line it lies above it.
    ''' </summary>
    Private Sub AddHitRegion(pA As Point, pB As Point, thickness As Double, inforCK As String)
        Dim hit As New Line With {
            .X1 = pA.X, .Y1 = pA.Y,
            .X2 = pB.X, .Y2 = pB.Y,
            .Stroke = Brushes.Transparent,
            .StrokeThickness = thickness + VungMoRong,
            .IsHitTestVisible = True
        }
        AddHandler hit.MouseLeftButtonDown, Sub(s, e)
                                                RaiseEvent ShapeClicked(Me, inforCK)
                                            End Sub
        _canvas.Children.Add(hit)
    End Sub

    ''' <summary>
    ''' Plain segment: a visible line plus the same widened hit region as the arrowed version, with
    ''' no zero-length check.
    ''' </summary>
    Public Sub DrawLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                        color As Color, thickness As Double,
                        Optional inforCK As String = Nothing)
        _allPoints.Add(New Point(x1, y1))
        _allPoints.Add(New Point(x2, y2))
        AddCommand(Sub(scale, ox, oy)
                       Dim p1 = TransformToCanvas(x1, y1, scale, ox, oy)
                       Dim p2 = TransformToCanvas(x2, y2, scale, ox, oy)
                       Dim line = New Line With {
                    .X1 = p1.X, .Y1 = p1.Y,
                    .X2 = p2.X, .Y2 = p2.Y,
                    .Stroke = New SolidColorBrush(color),
                    .StrokeThickness = thickness
                }
                       _canvas.Children.Add(line)
                       AddHitRegion(p1, p2, thickness, inforCK)
                   End Sub)
    End Sub

    ''' <summary>
    ''' (x, y) is the lower-left corner in world units, and Rong and Cao extend right and up; the
    ''' fill is optional.
    ''' </summary>
    Public Sub DrawRect(x As Double, y As Double,
                        Rong As Double, Cao As Double,
                        strokeColor As Color,
                        thickness As Double,
                        Optional inforCK As String = Nothing,
                        Optional fillColor As Color? = Nothing)
        _allPoints.Add(New Point(x, y))
        _allPoints.Add(New Point(x + Rong, y + Cao))
        AddCommand(Sub(scale, ox, oy)
                       Dim wR = Rong * scale, hR = Cao * scale
                       Dim cx = ox + x * scale
                       ' The canvas top comes from the world top edge y + Cao, because the Y flip
                       ' turns the highest world point into the smallest canvas Y.
                       Dim cy = _canvas.ActualHeight - (oy + (y + Cao) * scale)

                       ' Rectangle thực tế
                       Dim rectReal = New Rectangle With {
                    .Width = wR,
                    .Height = hR,
                    .Stroke = New SolidColorBrush(strokeColor),
                    .StrokeThickness = thickness
                }
                       If fillColor.HasValue Then rectReal.Fill = New SolidColorBrush(fillColor.Value)
                       Canvas.SetLeft(rectReal, cx)
                       Canvas.SetTop(rectReal, cy)
                       _canvas.Children.Add(rectReal)

                       ' Vùng click mở rộng
                       Dim rectHit = New Rectangle With {
                    .Width = wR + VungMoRong,
                    .Height = hR + VungMoRong,
                    .Stroke = Brushes.Transparent,
                    .Fill = Brushes.Transparent,
                    .IsHitTestVisible = True
                }
                       ' The hit rectangle is VungMoRong pixels larger in each dimension and
                       ' shifted back by half of that, giving a 5-pixel margin all round. Its
                       ' Transparent fill makes the interior clickable even when the visible
                       ' rectangle has no fill.
                       Canvas.SetLeft(rectHit, cx - VungMoRong / 2)
                       Canvas.SetTop(rectHit, cy - VungMoRong / 2)
                       AddHandler rectHit.MouseLeftButtonDown, Sub(s, e)
                                                                   RaiseEvent ShapeClicked(Me, inforCK)
                                                               End Sub
                       _canvas.Children.Add(rectHit)
                   End Sub)
    End Sub

    ''' <summary>
    ''' Same layout as DrawRect, but the corners are rounded by BK world units, scaled with the
    ''' drawing, on both the visible and the hit rectangles.
    ''' </summary>
    Public Sub DrawDai(x As Double, y As Double,
                   Rong As Double, Cao As Double,
                   strokeColor As Color,
                   thickness As Double,
                   Optional BK As Double = 0,
                   Optional inforCK As String = Nothing,
                   Optional fillColor As Color? = Nothing)

        _allPoints.Add(New Point(x, y))
        _allPoints.Add(New Point(x + Rong, y + Cao))

        AddCommand(Sub(scale, ox, oy)
                       ' A zero or negative scaled size draws nothing, not even a hit region,
                       ' although both corners were already added to the bounds.
                       If Rong * scale <= 0 OrElse Cao * scale <= 0 Then Return

                       Dim wR = Rong * scale
                       Dim hR = Cao * scale
                       Dim cx = ox + x * scale
                       Dim cy = _canvas.ActualHeight - (oy + (y + Cao) * scale)

                       ' Hình chữ nhật chính
                       Dim rectReal = New Rectangle With {
                    .Width = wR,
                    .Height = hR,
                    .Stroke = New SolidColorBrush(strokeColor),
                    .StrokeThickness = thickness,
                    .RadiusX = BK * scale,
                    .RadiusY = BK * scale
                }
                       If fillColor.HasValue Then
                           rectReal.Fill = New SolidColorBrush(fillColor.Value)
                       End If
                       Canvas.SetLeft(rectReal, cx)
                       Canvas.SetTop(rectReal, cy)
                       _canvas.Children.Add(rectReal)

                       ' Hình chữ nhật đệm (để bắt click)
                       Dim rectHit = New Rectangle With {
                    .Width = wR + VungMoRong,
                    .Height = hR + VungMoRong,
                    .Stroke = Brushes.Transparent,
                    .Fill = Brushes.Transparent,
                    .IsHitTestVisible = True,
                    .RadiusX = BK * scale,
                    .RadiusY = BK * scale
                }
                       ' As in DrawRect, the padding is split evenly, so the hit rectangle extends
                       ' VungMoRong/2 pixels past every edge.
                       Canvas.SetLeft(rectHit, cx - VungMoRong / 2)
                       Canvas.SetTop(rectHit, cy - VungMoRong / 2)

                       AddHandler rectHit.MouseLeftButtonDown, Sub(s, e)
                                                                   RaiseEvent ShapeClicked(Me, inforCK)
                                                               End Sub

                       _canvas.Children.Add(rectHit)
                   End Sub)
    End Sub

    ''' <summary>
    ''' (cx, cy) is the centre and r the radius in world units; the bounds get two opposite corners
    ''' of the enclosing square.
    ''' </summary>
    Public Sub DrawCircle(cx As Double, cy As Double, r As Double,
                      strokeColor As Color, thickness As Double,
                      Optional inforCK As String = Nothing,
                      Optional fillColor As Color? = Nothing)
        _allPoints.Add(New Point(cx - r, cy - r))
        _allPoints.Add(New Point(cx + r, cy + r))
        AddCommand(Sub(scale, ox, oy)
                       Dim dRThucTe = 2 * r * scale
                       Dim canvasX = ox + (cx - r) * scale
                       ' An Ellipse is placed by its top-left corner, which is the world point (cx
                       ' - r, cy + r) after the Y flip.
                       Dim canvasY = _canvas.ActualHeight - (oy + (cy + r) * scale)

                       ' Vẽ vòng tròn thực tế
                       Dim circleReal = New Ellipse With {
                    .Width = dRThucTe,
                    .Height = dRThucTe,
                    .Stroke = New SolidColorBrush(strokeColor),
                    .StrokeThickness = thickness
                }
                       If fillColor.HasValue Then circleReal.Fill = New SolidColorBrush(fillColor.Value)
                       Canvas.SetLeft(circleReal, canvasX)
                       Canvas.SetTop(circleReal, canvasY)
                       _canvas.Children.Add(circleReal)

                       ' Vẽ vùng click rộng hơn
                       Dim circleHit = New Ellipse With {
                    .Width = 2 * (r * scale + VungMoRong / 2 / 2), ' VungMoRong/2 → bán kính ra ngoài
                    .Height = 2 * (r * scale + VungMoRong / 2 / 2),
                    .Stroke = Brushes.Transparent,
                    .Fill = Brushes.Transparent
                }
                       ' The hit ellipse radius is r * scale plus VungMoRong/4, which is 2.5
                       ' pixels extra by default, and it is shifted by that same amount so it
                       ' stays concentric.
                       Canvas.SetLeft(circleHit, ox + (cx - r) * scale - VungMoRong / 2 / 2)
                       Canvas.SetTop(circleHit, _canvas.ActualHeight - (oy + (cy + r) * scale) - VungMoRong / 2 / 2)
                       AddHandler circleHit.MouseLeftButtonDown, Sub(s, e)
                                                                     RaiseEvent ShapeClicked(Me, inforCK)
                                                                 End Sub
                       _canvas.Children.Add(circleHit)
                   End Sub)
        ' Adds a gray cross through the centre, each arm reaching 2r from it so each line spans
        ' 4r, drawn through veCanvas.cad and passing on inforCK.
        veCanvas.cad.DrawLine(cx - 2 * r, cy, cx + 2 * r, cy, Colors.Gray, 1, inforCK)
        veCanvas.cad.DrawLine(cx, cy - 2 * r, cx, cy + 2 * r, Colors.Gray, 1, inforCK)
    End Sub

    ''' <summary>
    ''' Same circle and hit ellipse as DrawCircle, without the centre cross; VungMoRong * 0.25
    ''' equals the VungMoRong/2/2 used there.
    ''' </summary>
    Public Sub DrawCircle_no_plus(cx As Double, cy As Double, r As Double,
                                  strokeColor As Color, thickness As Double,
                                  Optional inforCK As String = Nothing,
                                  Optional fillColor As Color? = Nothing)
        _allPoints.Add(New Point(cx - r, cy - r))
        _allPoints.Add(New Point(cx + r, cy + r))
        AddCommand(Sub(scale, ox, oy)
                       Dim dRThucTe = 2 * r * scale
                       Dim canvasX = ox + (cx - r) * scale
                       Dim canvasY = _canvas.ActualHeight - (oy + (cy + r) * scale)

                       ' Vẽ vòng tròn thực tế
                       Dim circleReal = New Ellipse With {
                    .Width = dRThucTe,
                    .Height = dRThucTe,
                    .Stroke = New SolidColorBrush(strokeColor),
                    .StrokeThickness = thickness
                }
                       If fillColor.HasValue Then circleReal.Fill = New SolidColorBrush(fillColor.Value)
                       Canvas.SetLeft(circleReal, canvasX)
                       Canvas.SetTop(circleReal, canvasY)
                       _canvas.Children.Add(circleReal)

                       ' Vẽ vùng click rộng hơn
                       Dim circleHit = New Ellipse With {
                    .Width = 2 * (r * scale + VungMoRong * 0.25), ' VungMoRong/2 → bán kính ra ngoài
                    .Height = 2 * (r * scale + VungMoRong * 0.25),
                    .Stroke = Brushes.Transparent,
                    .Fill = Brushes.Transparent
                }
                       Canvas.SetLeft(circleHit, ox + (cx - r) * scale - VungMoRong * 0.25)
                       Canvas.SetTop(circleHit, _canvas.ActualHeight - (oy + (cy + r) * scale) - VungMoRong * 0.25)
                       AddHandler circleHit.MouseLeftButtonDown, Sub(s, e)
                                                                     RaiseEvent ShapeClicked(Me, inforCK)
                                                                 End Sub
                       _canvas.Children.Add(circleHit)
                   End Sub)

    End Sub

    ''' <summary>
    ''' Places the TextBlock's top-left corner at the world point, so on screen the text hangs below
    ''' it. fontSize stays in pixels, and only the anchor counts toward the bounds.
    ''' </summary>
    Public Sub DrawText(txt As String, x As Double, y As Double,
                        color As Color, fontSize As Double)
        _allPoints.Add(New Point(x, y))
        AddCommand(Sub(scale, ox, oy)
                       Dim tb = New TextBlock With {
                    .Text = txt,
                    .Foreground = New SolidColorBrush(color),
                    .FontSize = fontSize
                }
                       ' There is no padded hit region here: the TextBlock itself takes the click
                       ' and reports the text and its world coordinates to two decimals.
                       AddHandler tb.MouseLeftButtonDown, Sub(s, e)
                                                              RaiseEvent ShapeClicked(Me, $"Text: '{txt}' tại ({x:F2},{y:F2})")
                                                          End Sub
                       Canvas.SetLeft(tb, ox + x * scale)
                       Canvas.SetTop(tb, _canvas.ActualHeight - (oy + y * scale))
                       _canvas.Children.Add(tb)
                   End Sub)
    End Sub

End Class
