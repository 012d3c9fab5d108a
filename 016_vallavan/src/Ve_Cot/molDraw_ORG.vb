' Draws lines, quadrilaterals, arcs, text and node circles onto a Bitmap with GDI+. Each routine
' opens its own Graphics from the bitmap, draws once and disposes it before returning, so calls
' can come in any order and each drawing is already on the bitmap afterwards. Pens and brushes
' passed in are not disposed here and stay with the caller, while those created inside are
' disposed.
Imports System.Drawing.Drawing2D
Namespace Ve_Cot
Module molDraw_ORG


    Public Sub Add_Line(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawLine(tPen, X1, Y1, X2, Y2)
        gr.Dispose()
    End Sub

    Public Sub Add_Line_with_Width(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tColor As Color, ByVal tWidth As Single)
        Dim gr As Graphics = Graphics.FromImage(bm)
        Dim tPen As New Pen(tColor, tWidth)
        gr.DrawLine(tPen, X1, Y1, X2, Y2)
        gr.Dispose()
        tPen.Dispose()
    End Sub


    ''' <summary>
    ''' Joins the four corners in the given order and closes back to the first, so any quadrilateral
    ''' works: (0,0),(10,0),(10,5),(0,5) gives a 10 by 5 box.
    ''' </summary>
    Public Sub Add_Rectangule_Bm(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal X3 As Decimal, ByVal Y3 As Decimal, ByVal X4 As Decimal, ByVal Y4 As Decimal, ByVal tPen As Pen)
        Add_Line(bm, X1, Y1, X2, Y2, tPen)
        Add_Line(bm, X2, Y2, X3, Y3, tPen)
        Add_Line(bm, X3, Y3, X4, Y4, tPen)
        Add_Line(bm, X4, Y4, X1, Y1, tPen)
    End Sub

    Public Sub Add_Arc(ByVal bm As Bitmap, ByVal Center_X As Decimal, ByVal Center_Y As Decimal, ByVal R As Decimal, ByVal Start_Angle As Decimal, ByVal tAngle As Decimal, ByVal tPen As Pen)
        Dim gr As Graphics = Graphics.FromImage(bm)
        ' The bounding square is centred on the centre point, so R=10 at (50,50) gives a 20 by 20
        ' square starting at (40,40). Angles are in degrees, as GDI+ expects.
        gr.DrawArc(tPen, CSng(Center_X - R), CSng(Center_Y - R), CSng(2 * R), CSng(2 * R), Start_Angle, tAngle)
        gr.Dispose()
    End Sub

    'ham them noi dung
    Public Sub Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush)
        ' The font size is fixed at 9 here, while Add_Text_with_Size takes the size from the
        ' caller.
        Dim tFont As New Font("Arial", 9, FontStyle.Regular)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawString(tText, tFont, tBrush, X, Y)
        gr.Dispose()
        tFont.Dispose()
    End Sub
    Public Sub Add_Text_with_Size(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush, ByVal Text_Size As Integer)
        Dim tFont As New Font("Arial", Text_Size, FontStyle.Regular)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawString(tText, tFont, tBrush, X, Y)
        gr.Dispose()
        tFont.Dispose()
    End Sub

    Public Sub Add_RText(ByVal bm As Bitmap, ByVal Text As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal A As Decimal)
        Dim path As New GraphicsPath
        Dim tFamily As New FontFamily("Arial")
        ' The text becomes an outline path at em size 16, anchored at (X,Y) rounded to whole
        ' pixels.
        path.AddString(Text, tFamily, FontStyle.Regular, 16,
            New Point(CInt(X), CInt(Y)), StringFormat.GenericDefault)

        ' transform the path
        Dim trans As New Matrix
        ' A is read as radians and converted to degrees, turning about the text anchor, so A = π/2
        ' rotates by 90 degrees.
        trans.RotateAt(CDbl(A * 180) / Math.PI, New PointF(CInt(X), CInt(Y)))
        path.Transform(trans)

        ' draw text
        Dim gr As Graphics = Graphics.FromImage(bm)
        ' The rotated text is always filled white, since there is no brush parameter.
        gr.FillPath(Brushes.White, path)
        gr.Dispose()
        trans.Dispose()
        tFamily.Dispose()
        path.Dispose()
    End Sub

    Public Sub Add_Text_Column_Label(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal tBrush As Brush)
        Dim tFont As New Font("Arial", 10, FontStyle.Regular)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawString(tText, tFont, tBrush, X, Y)
        gr.Dispose()
        tFont.Dispose()
    End Sub


    'ham ve mot noi
    Public Sub Add_SNode(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal, ByVal fill As Boolean, ByVal cl As Color)
        Dim tPen As New Pen(cl, 3)
        Dim tbr As New SolidBrush(Color.Red)
        Dim gr As Graphics = Graphics.FromImage(bm)
        ' Offsetting by half the diameter centres the circle on (X,Y), so D=10 at (100,100) spans
        ' 95 to 105.
        gr.DrawEllipse(tPen, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        ' The fill is always red whatever cl is, because cl only colours the 3-wide outline.
        ' Filling after the outline covers its inner half.
        If fill Then gr.FillEllipse(tbr, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        gr.Dispose()
        tbr.Dispose()
        tPen.Dispose()
    End Sub
    Public Sub Add_SNode_Hollow(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal)
        Dim tPen As New Pen(Color.Yellow, 3)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawEllipse(tPen, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        gr.Dispose()
        tPen.Dispose()
    End Sub

End Module
End Namespace
