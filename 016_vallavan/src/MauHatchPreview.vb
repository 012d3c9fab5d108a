Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Dựng mẫu hatch bằng vector (DrawingBrush + Pen) cho picker — chạy hoàn toàn bằng code,
''' không đụng file, không phụ thuộc font.
'''
''' Mỗi mẫu là một hàm trả về Brush (DrawingBrush) — vẽ thẳng vào ô preview bất kể
''' môi trường. Lớp này chỉ để HIỂN THỊ.
''' </summary>
Public Module MauHatchPreview

    ''' <summary>Bộ mẫu hatch phổ biến; mỗi mẫu được vẽ bằng
    ''' vài nét tượng trưng cho đặc trưng của pattern (gạch kim loại chéo, gạch xây,
    ''' bê tông có hạt, chấm...) — nhìn là tự phân biệt được để chọn.</summary>
    Public ReadOnly BoMau As String() = {
        "SOLID",
        "ANSI31", "ANSI32", "ANSI33", "ANSI37", "ANSI38",
        "AR-CONC", "AR-B816", "AR-B88", "BRICK",
        "AR-SAND", "LINE", "NET", "NET3", "DOTS",
        "GRAVEL", "CROSS", "EARTH"
    }

    Public Function TaoBrush(pattern As String) As Brush
        ' Null or non-string input becomes "", and names are trimmed and upper-cased, so " ansi31"
        ' and "ANSI31" give the same brush.
        Select Case (If(pattern, "")).Trim().ToUpperInvariant()
            Case "SOLID" : Return New SolidColorBrush(Color.FromRgb(200, 200, 200))
            Case "ANSI31" : Return NetNghieng(8, 45)
            Case "ANSI32" : Return NetNghieng(12, 45)
            ' ANSI33 and ANSI38 share one preview, as do the three brick names and AR-SAND with
            ' DOTS.
            Case "ANSI33", "ANSI38" : Return NetNghieng(6, 45)
            Case "ANSI37" : Return LuoiNghieng(8)   ' 2 hướng (lưới)
            Case "AR-CONC" : Return BeTong()
            Case "AR-B816", "AR-B88", "BRICK" : Return GachXay()
            Case "AR-SAND", "DOTS" : Return ChamDot(6)
            Case "LINE" : Return NetNgang(8)   ' 1 hướng ngang
            Case "NET" : Return LuoiVuong(8)   ' lưới vuông, không chéo
            Case "NET3" : Return LuoiVuong(6)   ' lưới dày hơn
            Case "GRAVEL" : Return SoiDa()
            Case "CROSS" : Return DauCong()   ' dấu cộng thưa
            Case "EARTH" : Return NetNgang(5)   ' nét ngang dày đặc
            ' Any name not listed, including an empty one, gets the 8-unit diagonal preview
            ' instead of an error.
            Case Else : Return NetNghieng(8, 45)
        End Select
    End Function

    ' ---------- nền tảng ----------

    Private Function ButVe() As Pen
        Dim b = New SolidColorBrush(Color.FromRgb(220, 220, 220))   ' nét xám nhạt trên nền card
        Dim p = New Pen(b, 0.8)
        ' A new frozen pen is made per call; a frozen pen cannot be changed afterwards and can be
        ' used from any thread.
        p.Freeze()
        Return p
    End Function

    ''' <summary>Gói một hình (Drawing) thành DrawingBrush lặp ô vuông oTile (đơn vị viewport).</summary>
    Private Function TaoTile(hinh As Drawing, oTile As Double, Optional goc As Double = 0) As DrawingBrush
        Dim bu As New DrawingBrush(hinh)
        bu.TileMode = TileMode.Tile
        ' Absolute units fix each tile at oTile device-independent pixels whatever the size of the
        ' painted area; an 8-unit tile repeats 15 times across a 120-wide preview.
        bu.ViewportUnits = BrushMappingMode.Absolute
        bu.Viewport = New Rect(0, 0, oTile, oTile)
        ' Rotation uses relative coordinates, so (0.5, 0.5) is the centre of the painted area;
        ' angles within 0.01 degrees skip the transform.
        If Math.Abs(goc) > 0.01 Then bu.RelativeTransform = New RotateTransform(goc, 0.5, 0.5)
        bu.Freeze()
        Return bu
    End Function

    ' ---------- các họ đường ----------

    Private Function NetNgang(kc As Double) As DrawingBrush
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(0, kc / 2), New Point(kc, kc / 2)))
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), kc)
    End Function

    Private Function NetNghieng(kc As Double, goc As Double) As DrawingBrush
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(0, kc / 2), New Point(kc, kc / 2)))
        ' The angle is negated because positive WPF rotation turns clockwise on screen; -45 makes
        ' the line rise from left to right.
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), kc, -goc)
    End Function

    Private Function LuoiVuong(kc As Double) As DrawingBrush   ' ngang + dọc
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(0, kc / 2), New Point(kc, kc / 2)))
        g.Children.Add(New LineGeometry(New Point(kc / 2, 0), New Point(kc / 2, kc)))
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), kc)
    End Function

    Private Function LuoiNghieng(kc As Double) As DrawingBrush   ' hai hướng chéo đối xứng
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(0, kc / 2), New Point(kc, kc / 2)))
        g.Children.Add(New LineGeometry(New Point(kc / 2, 0), New Point(kc / 2, kc)))
        ' Same horizontal-plus-vertical cross as LuoiVuong, turned 45 degrees into a diagonal
        ' grid.
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), kc, -45)
    End Function

    Private Function ChamDot(kc As Double) As DrawingBrush   ' chấm đặc
        Dim g = New GeometryGroup()
        g.Children.Add(New EllipseGeometry(New Point(kc / 2, kc / 2), 0.6, 0.6))
        ' Dots are filled with no pen, so a 0.6 radius gives a 1.2-unit dot.
        Dim d = New GeometryDrawing(New SolidColorBrush(Color.FromRgb(220, 220, 220)), Nothing, g)
        Return TaoTile(d, kc)
    End Function

    ' ---------- các mẫu vật liệu ----------

    Private Function GachXay() As DrawingBrush   ' lưới: hàng ngang + cột đứng so le
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(0, 8), New Point(16, 8)))    ' viền dưới hàng trên
        g.Children.Add(New LineGeometry(New Point(0, 16), New Point(16, 16)))  ' viền trên hàng dưới
        ' The upper-row joint sits mid-tile while the lower-row joints sit on the tile edges at 0
        ' and 16, so neighbouring tiles offset the rows by half a brick.
        g.Children.Add(New LineGeometry(New Point(8, 0), New Point(8, 8)))     ' mạch đứng hàng trên
        g.Children.Add(New LineGeometry(New Point(0, 8), New Point(0, 16)))    ' mạch trái
        g.Children.Add(New LineGeometry(New Point(16, 8), New Point(16, 16)))  ' mạch phải (đồng bộ tile)
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), 16)
    End Function

    Private Function BeTong() As DrawingBrush   ' nền xám nhạt + chấm hạt thô
        Dim g = New GeometryGroup()
        g.Children.Add(New EllipseGeometry(New Point(3, 4), 0.7, 0.7))
        g.Children.Add(New EllipseGeometry(New Point(10, 9), 0.7, 0.7))
        g.Children.Add(New EllipseGeometry(New Point(6, 13), 0.7, 0.7))
        g.Children.Add(New LineGeometry(New Point(8, 3), New Point(11, 5)))   ' vết nét ngắn thưa
        g.Children.Add(New LineGeometry(New Point(2, 10), New Point(4, 12)))
        g.Children.Add(New LineGeometry(New Point(12, 13), New Point(14, 11)))
        ' The grey fill only covers the closed ellipses; the short lines have no area and are only
        ' stroked.
        Return TaoTile(New GeometryDrawing(New SolidColorBrush(Color.FromRgb(200, 200, 200)), ButVe(), g), 16)
    End Function

    Private Function SoiDa() As DrawingBrush   ' đá dăm: những vệt tròn rải rác
        Dim g = New GeometryGroup()
        g.Children.Add(New EllipseGeometry(New Point(4, 4), 2.0, 1.4))
        g.Children.Add(New EllipseGeometry(New Point(11, 9), 1.6, 1.1))
        g.Children.Add(New EllipseGeometry(New Point(5, 12), 1.4, 1.0))
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), 16)
    End Function

    Private Function DauCong() As DrawingBrush   ' dấu cộng, ô thưa
        Dim g = New GeometryGroup()
        g.Children.Add(New LineGeometry(New Point(3, 5), New Point(7, 5)))   ' ngang
        g.Children.Add(New LineGeometry(New Point(5, 3), New Point(5, 7)))   ' dọc
        Return TaoTile(New GeometryDrawing(Nothing, ButVe(), g), 10)
    End Function

End Module

''' <summary>String tên mẫu → Brush (cho binding DataTemplate ở picker).</summary>
Public Class HatchMauConverter
    Implements System.Windows.Data.IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.Convert
        ' TryCast yields Nothing for non-string items, which TaoBrush shows as the default
        ' diagonal.
        Return TaoBrush(TryCast(value, String))
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Previews are one-way; DoNothing leaves the bound source unchanged.
        Return System.Windows.Data.Binding.DoNothing
    End Function
End Class
''' <summary>ColorIndex ACI ('123') → Brush (cho preview mẫu chữ trong picker).</summary>
Public Class AciMauConverter
    Implements System.Windows.Data.IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.Convert
        Try
            ' Nothing converts to 0 and falls outside the range; a non-numeric string, or one
            ' beyond Short range such as "40000", throws and ends up transparent.
            Dim idx As Short = System.Convert.ToInt16(value)
            ' Only 1–255 map to a fixed colour; in ACI 0 is ByBlock and 256 is ByLayer.
            If idx < 1 OrElse idx > 255 Then Return Brushes.Transparent
            Dim c = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, idx)
            Dim dc = c.ColorValue
            Return New SolidColorBrush(Color.FromRgb(dc.R, dc.G, dc.B))
        Catch
            Return Brushes.Transparent
        End Try
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.ConvertBack
        Return System.Windows.Data.Binding.DoNothing
    End Function
End Class
