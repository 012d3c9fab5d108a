' Low-level GDI+ drawing helpers used by the column views. Each call opens a Graphics on the
' target bitmap, draws one primitive, and disposes the Graphics along with any pen, brush, font or
' path it created itself. Pens passed in by the caller are left for the caller to dispose.
' Coordinates arrive as Decimal and are converted to Single for GDI+, or rounded to Int32 in
' Add_RText.
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO
Module molDraw_ORG
    Public Sub Add_Line(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim tP As Graphics = Graphics.FromImage(bm)
        tP.DrawLine(tPen, Convert.ToSingle(X1), Convert.ToSingle(Y1), Convert.ToSingle(X2), Convert.ToSingle(Y2))
        tP.Dispose()
    End Sub
    Public Sub Add_Line_with_Width(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tColor As Color, tWidth As Single)
        Dim tP As Graphics = Graphics.FromImage(bm)
        Dim tPen As Pen = New Pen(tColor, tWidth)
        tP.DrawLine(tPen, Convert.ToSingle(X1), Convert.ToSingle(Y1), Convert.ToSingle(X2), Convert.ToSingle(Y2))
        tP.Dispose()
        tPen.Dispose()
    End Sub

    ''' <summary>
    ''' Connects the four points in the order given and closes back to the first. The points are not
    ''' required to form a right-angled rectangle.
    ''' </summary>
    Public Sub Add_Rectangule(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal X3 As Decimal, ByVal Y3 As Decimal, ByVal X4 As Decimal, ByVal Y4 As Decimal, ByVal tPen As Pen)
        Add_Line(bm, X1, Y1, X2, Y2, tPen)
        Add_Line(bm, X2, Y2, X3, Y3, tPen)
        Add_Line(bm, X3, Y3, X4, Y4, tPen)
        Add_Line(bm, X4, Y4, X1, Y1, tPen)
    End Sub

    ''' <summary>
    ''' Converts a centre and radius into the bounding square that DrawArc expects. Both angles are
    ''' in degrees, measured clockwise from the +x axis because screen y points down.
    ''' </summary>
    Public Sub Add_Arc(ByVal bm As Bitmap, ByVal Center_X As Decimal, ByVal Center_Y As Decimal, ByVal R As Decimal, ByVal Start_Angle As Decimal, ByVal tAngle As Decimal, ByVal tPen As Pen)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.DrawArc(tPen, Convert.ToSingle(Center_X - R), Convert.ToSingle(Center_Y - R), Convert.ToSingle(2 * R), Convert.ToSingle(2 * R), Convert.ToSingle(Start_Angle), Convert.ToSingle(tAngle))
        g.Dispose()
    End Sub

    Public Sub Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush)
        Dim f As Font = New Font("Arial", 9, FontStyle.Regular)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.DrawString(tText, f, tBrush, Convert.ToSingle(X), Convert.ToSingle(Y))
        g.Dispose()
        f.Dispose()
    End Sub
    Public Sub Add_Text_with_Size(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush, ByVal Text_Size As Integer)
        Dim f As Font = New Font("Arial", Text_Size, FontStyle.Regular)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.DrawString(tText, f, tBrush, Convert.ToSingle(X), Convert.ToSingle(Y))
        g.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' A is in radians and is converted to degrees for RotateAt. The text is laid out as a 16-unit
    ''' path at the rounded (X, Y), rotated about that same point, and filled white.
    ''' </summary>
    Public Sub Add_RText(ByVal bm As Bitmap, ByVal Text As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal A As Decimal)
        '  A = 1 --- A = A_value: A_value in PI value
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        Dim tFamily As New FontFamily("Arial")
        path.AddString(Text, tFamily, 0, 16, New Point(Convert.ToInt32(X), Convert.ToInt32(Y)), StringFormat.GenericDefault)

        Dim tMatrix As New System.Drawing.Drawing2D.Matrix
        tMatrix.RotateAt(A * 180 / Math.PI, New Point(Convert.ToInt32(X), Convert.ToInt32(Y)))

        path.Transform(tMatrix)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.FillPath(Brushes.White, path)
        g.Dispose()
        tMatrix.Dispose()
        tFamily.Dispose()
        path.Dispose()
    End Sub
    Public Sub Add_Text_Column_Label(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush)
        Dim f As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.DrawString(tText, f, tBrush, Convert.ToSingle(X), Convert.ToSingle(Y))
        g.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' The red fill is painted after the outline, so it covers the inner half of the 3-pixel yellow
    ''' stroke, which is centred on the ellipse edge. D is the diameter, and (X, Y) is the centre.
    ''' </summary>
    Public Sub Add_SNode(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal)
        Dim tPen As Pen = New Pen(Color.Yellow, 3)
        Dim tBrush As New SolidBrush(Color.Red)
        Dim g1 As Graphics = Graphics.FromImage(bm)
        g1.DrawEllipse(tPen, Convert.ToSingle(X - D / 2), Convert.ToSingle(Y - D / 2), Convert.ToSingle(D), Convert.ToSingle(D))
        g1.FillEllipse(tBrush, Convert.ToSingle(X - D / 2), Convert.ToSingle(Y - D / 2), Convert.ToSingle(D), Convert.ToSingle(D))
        g1.Dispose()
        tBrush.Dispose()
        tPen.Dispose()
    End Sub
    ''' <summary>
    ''' Same outline and size as Add_SNode but without the fill, so the node shows as an empty ring.
    ''' </summary>
    Public Sub Add_SNode_Hollow(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal)
        Dim tPen As Pen = New Pen(Color.Yellow, 3)
        Dim g1 As Graphics = Graphics.FromImage(bm)
        g1.DrawEllipse(tPen, Convert.ToSingle(X - D / 2), Convert.ToSingle(Y - D / 2), Convert.ToSingle(D), Convert.ToSingle(D))
        g1.Dispose()
        tPen.Dispose()
    End Sub

End Module
