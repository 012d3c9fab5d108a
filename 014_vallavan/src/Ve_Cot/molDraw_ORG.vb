' Helpers that paint lines, arcs, text and bar markers onto a Bitmap with GDI+. Each call creates
' its own Graphics from the bitmap and disposes it after one draw, so calls share no state and can
' come in any order. Pens and brushes passed in stay with the caller, while pens and fonts created
' inside a helper are disposed there.
Imports System.Drawing.Drawing2D

Namespace Ve_Cot
Module molDraw_ORG

    ''' <summary>
    ''' Decimal coordinates are narrowed to Single because GDI+ draws in floating-point pixels.
    ''' </summary>
    Sub Add_Line(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim gr As Graphics
        gr = Graphics.FromImage(bm)
        gr.DrawLine(tPen, CSng(X1), CSng(Y1), CSng(X2), CSng(Y2))
        gr.Dispose()

    End Sub
    ''' <summary>
    ''' Builds a pen of the given color and width for this one line, then disposes it.
    ''' </summary>
    Sub Add_Line_with_Width(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, tColor As Color, tWidth As Single)
        Dim gr As Graphics
        gr = Graphics.FromImage(bm)
        Dim tPen As New Pen(tColor, tWidth)
        gr.DrawLine(tPen, CSng(X1), CSng(Y1), CSng(X2), CSng(Y2))
        tPen.Dispose()
        gr.Dispose()

    End Sub

    ''' <summary>
    ''' Joins the four corners in order and closes back to the first, so the shape need not be
    ''' axis-aligned.
    ''' </summary>
    Sub Add_Rectangule_Bm(ByVal bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal X3 As Decimal, ByVal Y3 As Decimal, ByVal X4 As Decimal, ByVal Y4 As Decimal, ByVal tPen As Pen)
        Add_Line(bm, X1, Y1, X2, Y2, tPen)
        Add_Line(bm, X2, Y2, X3, Y3, tPen)
        Add_Line(bm, X3, Y3, X4, Y4, tPen)
        Add_Line(bm, X4, Y4, X1, Y1, tPen)

    End Sub

    Sub Add_Arc(ByVal bm As Bitmap, ByVal Center_X As Decimal, ByVal Center_Y As Decimal, ByVal R As Decimal, ByVal Start_Angle As Decimal, ByVal tAngle As Decimal, ByVal tPen As Pen)
        Dim gr As Graphics
        gr = Graphics.FromImage(bm)
        ' DrawArc takes the bounding square of the whole circle, so the corner is the center minus
        ' R and the side is 2R. Angles are in degrees, measured clockwise.
        gr.DrawArc(tPen, CSng(Center_X - R), CSng(Center_Y - R), CSng(2 * R), CSng(2 * R), CSng(Start_Angle), CSng(tAngle))
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' X and Y are the top-left of the text box, drawn in 9-point Arial.
    ''' </summary>
    Sub Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, tBrush As Brush)
        Dim fontDem1 As New Font("Arial", 9, FontStyle.Regular)
        Dim gr0 As Graphics = Graphics.FromImage(bm)
        gr0.DrawString(tText, fontDem1, tBrush, CSng(X), CSng(Y))
        gr0.Dispose()
        fontDem1.Dispose()

    End Sub
    Sub Add_Text_with_Size(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, tBrush As Brush, Text_Size As Integer)
        Dim fontDem1 As New Font("Arial", Text_Size, FontStyle.Regular)
        Dim gr0 As Graphics = Graphics.FromImage(bm)
        gr0.DrawString(tText, fontDem1, tBrush, CSng(X), CSng(Y))
        gr0.Dispose()
        fontDem1.Dispose()

    End Sub


    ''' <summary>
    ''' Turns Text into a 16-unit Arial path starting at (X, Y), rotates it about that point by A
    ''' radians converted to degrees, and fills it white. CInt rounds X and Y to whole pixels.
    ''' </summary>
    Sub Add_RText(ByVal bm As Bitmap, ByVal Text As String, ByVal X As Decimal, ByVal Y As Decimal, ByVal A As Decimal)

        Dim Family As New FontFamily("Arial")
        Dim GraphPath As New GraphicsPath()
        GraphPath.AddString(Text, Family, CInt(FontStyle.Regular), 16, New Point(CInt(X), CInt(Y)), StringFormat.GenericDefault)
        Dim Rotat As New Matrix()
        Rotat.RotateAt(CSng(A * 180 / Math.PI), New Point(CInt(X), CInt(Y)))
        GraphPath.Transform(Rotat)

        Dim gr1 As Graphics = Graphics.FromImage(bm)
        gr1.FillPath(Brushes.White, GraphPath)
        gr1.Dispose()
        Rotat.Dispose()
        GraphPath.Dispose()
        Family.Dispose()

    End Sub

    Sub Add_Text_Column_Label(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal, tBrush As Brush)
        Dim fontDem1 As New Font("Arial", 10, FontStyle.Regular)
        Dim gr0 As Graphics = Graphics.FromImage(bm)
        gr0.DrawString(tText, fontDem1, tBrush, CSng(X), CSng(Y))
        gr0.Dispose()
        fontDem1.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a circle of diameter D centered on (X, Y) with a 3-pixel outline in cl. When fill is
    ''' True, red paint covers the inside, including the inner half of the outline.
    ''' </summary>
    Sub Add_SNode(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal, fill As Boolean, cl As Color)

        Dim tPen As Pen = New Pen(cl, 3)
        Dim tSBrush = New SolidBrush(Color.Red)
        Dim gr0 As Graphics = Graphics.FromImage(bm)
        gr0.DrawEllipse(tPen, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        If fill = True Then
            gr0.FillEllipse(tSBrush, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        End If
        gr0.Dispose()
        tSBrush.Dispose()
        tPen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the same outline as Add_SNode, but always yellow and never filled.
    ''' </summary>
    Sub Add_SNode_Hollow(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal D As Decimal)

        Dim tPen As Pen = New Pen(Color.Yellow, 3)
        Dim gr0 As Graphics = Graphics.FromImage(bm)
        gr0.DrawEllipse(tPen, CSng(X - D / 2), CSng(Y - D / 2), CSng(D), CSng(D))
        gr0.Dispose()
        tPen.Dispose()

    End Sub

End Module
End Namespace
