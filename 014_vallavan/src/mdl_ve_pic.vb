' Renders a preview of a structural grid into a PictureBox with GDI+: a scaled frame, one vertical
' line per row of an X ListView and one horizontal line per row of a second ListView, each with
' dimension arrows, spacing labels and circled tags. Both drawing routines first call newbtimap
' for a fresh black bitmap. They then share the module's Graphics g, scale u and margins
' Leftalg/Topalg. Every coordinate is shifted by the public offsets mox and moy, and the scale
' comes from the public kkkkk; these must hold the wanted values before a call.
Imports Autodesk.AutoCAD.Publishing
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Module mdl_ve_pic
    ''' <summary>
    ''' Bitmap and Graphics shared by the drawing routines; only newbtimap assigns them, and every
    ''' drawing call goes through g.
    ''' </summary>
    Dim bmp As Bitmap
    Dim g As Graphics

    Public m_D As New Point
    ''' <summary>
    ''' Pixel margins that center the scaled frame in the picture, recomputed at the start of each
    ''' drawing routine.
    ''' </summary>
    Dim Leftalg As Integer = 0
    Dim Topalg As Integer = 0

    ''' <summary>
    ''' Disposes the previous Graphics, makes a bitmap the size of pic, points g at it with
    ''' antialiasing and shows it. The old image is read before the swap and disposed only after
    ''' pic.Image refers to the new bitmap, so the control never shows a disposed image. A zero
    ''' width or height makes the Bitmap constructor throw; the drawing routines catch that and the
    ''' picture stays unchanged.
    ''' </summary>
    Public Sub newbtimap(ByVal pic As PictureBox)
        If g IsNot Nothing Then g.Dispose()
        Dim oldImage As System.Drawing.Image = pic.Image
        bmp = New Bitmap(pic.Width, pic.Height)
        g = Graphics.FromImage(bmp)
        g.SmoothingMode = SmoothingMode.AntiAlias
        pic.Image = bmp
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the larger value; when x equals y it returns y, so Max(3000, 3000) = 3000.
    ''' </summary>
    Public Function Max(ByVal x As Double, ByVal y As Double) As Double
        If x <= y Then Max = y Else Max = x
    End Function
    ''' <summary>
    ''' Scale in pixels per model unit, set by each drawing routine from kkkkk and the larger
    ''' extent.
    ''' </summary>
    Dim u As Double
    ''' <summary>
    ''' Pixel length that the longer side of the frame is scaled to.
    ''' </summary>
    Public kkkkk As Integer
    Dim n As Integer
    ''' <summary>
    ''' Pixel offsets added to every x and y coordinate, shifting the whole drawing.
    ''' </summary>
    Public mox As Integer
    Public moy As Integer
    Public moxo As Integer
    Public moyo As Integer
    Public mov As Boolean
    ''' <summary>
    ''' Draws the plan grid. Liv_X rows become vertical lines and Liv_Y rows horizontal lines, each
    ''' at the position in SubItems(2) times u. Column 1 of the next row is printed as the spacing
    ''' between neighbours. The row text (X) or ToABCD(i, True) (Y) goes in a circle. Any exception,
    ''' such as non-numeric cell text, ends drawing silently and leaves whatever was already drawn
    ''' on the new bitmap.
    ''' </summary>
    Public Sub Ve_hinh_truc_XY(ByVal PictureBox1 As PictureBox, ByVal Liv_X As ListView, ByVal Liv_Y As ListView)
        Dim penCadet As New Pen(Color.CadetBlue, 1)
        Dim penGreen1 As New Pen(Color.YellowGreen, 1)
        Dim penGreen2 As New Pen(Color.YellowGreen, 2)
        Dim p As New Pen(Color.CadetBlue, 1)
        Try
            newbtimap(PictureBox1)
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox1.Width, PictureBox1.Height)
            Dim R_X As Integer
            Dim R_Y As Integer
            Dim max_X As Double
            Try
                ' The last row's column 2 is taken as the total extent, so rows are expected in
                ' increasing order of position. An empty list or non-numeric text falls back to
                ' 3000.
                max_X = Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text
            Catch
                max_X = 3000
            End Try
            Dim max_Y As Double
            Try
                max_Y = Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text
            Catch
                max_Y = 3000
            End Try
            ' Example: kkkkk = 300, max_X = 6000, max_Y = 3000 gives u = 0.05, so R_X = 300 and
            ' R_Y = 150 pixels. If both extents are zero, u = 0 and all lines collapse onto the
            ' margins.
            If Max(max_X, max_Y) = 0 Then u = 0 Else u = kkkkk / Max(max_X, max_Y)
            R_X = max_X * u
            R_Y = max_Y * u

            ' With the frame above in a 500 x 400 picture, Leftalg = 100 and Topalg = 125. The
            ' frame then spans y 125 to 275, and Height - Topalg is its bottom edge.
            Leftalg = (PictureBox1.Width - R_X) / 2
            Topalg = (PictureBox1.Height - R_Y) / 2
            g.DrawRectangle(penGreen1, Leftalg + mox, Topalg + moy, R_X, R_Y)
            p.EndCap = Drawing2D.LineCap.ArrowAnchor
            Dim Chieu_X As Integer
            Dim Chieu_Y As Integer
            If Liv_X.Items.Count > 0 Then
                For i As Integer = 0 To Liv_X.Items.Count - 1 'Ve duong cot

                    ' Each X position maps to x = Leftalg + pos * u, with the cell text converted
                    ' to a number implicitly. A thin tick runs 50 px below the frame bottom, and a
                    ' 2 px line spans the frame height.
                    g.DrawLine(penCadet, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + 50 + moy)
                    g.DrawLine(penGreen2, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, Topalg + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + moy)

                    If i < Liv_X.Items.Count - 1 Then
                        ' Between neighbours a dimension line sits 40 px below the frame; drawing
                        ' it in both directions puts the arrow cap at each end.
                        g.DrawLine(p, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + 40 + moy, CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + 40 + moy)
                        g.DrawLine(p, CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + 40 + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox1.Height - Topalg + 40 + moy)
                        ' The next row's column 1 text is centered over the span at left end +
                        ' (span - text width) / 2, 14 px above the dimension line. The two -5
                        ' terms cancel apart from rounding.
                        g.DrawString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, _
                                               CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + (CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u - 5) - CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - 5) - g.MeasureString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font).Width) / 2 + mox, _
                                               PictureBox1.Height - Topalg + 40 - 14 + moy)
                    End If


                    ' The circle has diameter max(text width, text height) + 4, is centered on the
                    ' line and starts 53 px below the frame. For example, text of 10 x 14 px gives
                    ' diameter 18, a circle left edge at x - 9, and text sitting 2 px down inside
                    ' it.
                    Chieu_X = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Width
                    Chieu_Y = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Height
                    g.DrawEllipse(penGreen1, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + mox, PictureBox1.Height - Topalg + 53 + moy, Math.Max(Chieu_X, Chieu_Y) + 4, Math.Max(Chieu_X, Chieu_Y) + 4)
                    g.DrawString(Liv_X.Items(i).Text, Liv_X.Font, Brushes.Cyan, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - Chieu_X / 2) + mox, _
                                               PictureBox1.Height - Topalg + 53 + (Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_Y) / 2 + moy)
                Next
            End If
            If Liv_Y.Items.Count > 0 Then


                For i As Integer = 0 To Liv_Y.Items.Count - 1 'Ve duong cot
                    ' Y positions run upward from the frame bottom as y = Height - Topalg - pos *
                    ' u, so position 0 lies on the bottom edge. The tick covers the 50 px left of
                    ' the frame, and the 2 px line runs to Width - Leftalg.
                    g.DrawLine(penCadet, Leftalg - 50 + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy, Leftalg + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy)
                    g.DrawLine(penGreen2, Leftalg + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy, PictureBox1.Width - Leftalg + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy)
                    If i < Liv_Y.Items.Count - 1 Then
                        g.DrawLine(p, Leftalg - 40 + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy, Leftalg - 40 + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i + 1).SubItems(2).Text * u) + moy)
                        g.DrawLine(p, Leftalg - 40 + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i + 1).SubItems(2).Text * u) + moy, Leftalg - 40 + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + moy)
                        ' DirectionVertical runs the spacing text down beside the line, centered
                        ' along the span by the same formula as the X labels; Using disposes the
                        ' StringFormat.
                        Using s As StringFormat = New StringFormat
                        s.FormatFlags = StringFormatFlags.DirectionVertical
                        g.DrawString(Liv_Y.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, _
                                                (Leftalg - 40 + mox), _
                                                CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) + (CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i + 1).SubItems(2).Text * u) - CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u) - g.MeasureString(Liv_Y.Items(i + 1).SubItems(1).Text, Liv_Y.Font).Width) / 2 + moy, s)
                        End Using

                    End If
                    ' The circle is sized from the row's own text, while the label drawn inside is
                    ' ToABCD(i, True). The circle's right edge sits 3 px left of where the tick
                    ' starts.
                    Chieu_X = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Width
                    Chieu_Y = g.MeasureString(Liv_Y.Items(i).Text, Liv_X.Font).Height
                    g.DrawEllipse(penGreen1, Leftalg - 50 - 3 - (Math.Max(Chieu_X, Chieu_Y) + 4) + mox, CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + moy, Math.Max(Chieu_X, Chieu_Y) + 4, Math.Max(Chieu_X, Chieu_Y) + 4)
                    Dim Ki_Hieu As String
                    Ki_Hieu = ToABCD(i, True)
                    g.DrawString(Ki_Hieu, Liv_Y.Font, Brushes.Cyan, (Leftalg - 50 - 3 - (Math.Max(Chieu_X, Chieu_Y) + 4)) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_X) / 2 + mox), CInt(PictureBox1.Height - Topalg - Liv_Y.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_Y) / 2 + moy))
                Next
            End If


        Catch ex As Exception

        Finally
            ' Disposes the four pens whether drawing finished or failed.
            p.Dispose()
            penCadet.Dispose()
            penGreen1.Dispose()
            penGreen2.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Draws the elevation with the same layout as Ve_hinh_truc_XY, but the horizontal lines and
    ''' vertical extent come from Liv_H. Its row text labels the circles directly, and each level
    ''' also gets a "Tầng" caption. It writes the same shared u, Leftalg and Topalg, so the routine
    ''' called last determines them.
    ''' </summary>
    Public Sub Ve_hinh_cao_H(ByVal PictureBox2 As PictureBox, ByVal Liv_X As ListView, ByVal Liv_Y As ListView, ByVal Liv_H As ListView)
        Dim penCadet As New Pen(Color.CadetBlue, 1)
        Dim penGreen1 As New Pen(Color.YellowGreen, 1)
        Dim penGreen2 As New Pen(Color.YellowGreen, 2)
        Dim p As New Pen(Color.CadetBlue, 1)

        Try
            newbtimap(PictureBox2)
            g.FillRectangle(Brushes.Black, 0, 0, PictureBox2.Width, PictureBox2.Height)
            Dim R_X As Integer
            Dim R_Y As Integer
            Dim max_X As Double
            Try
                max_X = Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text
            Catch
                max_X = 3000
            End Try
            Dim max_Y As Double
            Try
                ' The vertical extent is the last Liv_H row's column 2, with the same 3000
                ' fallback.
                max_Y = Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text
            Catch
                max_Y = 3000
            End Try

            If Max(max_X, max_Y) = 0 Then u = 0 Else u = kkkkk / Max(max_X, max_Y)

            R_X = max_X * u
            R_Y = max_Y * u

            Leftalg = (PictureBox2.Width - R_X) / 2
            Topalg = (PictureBox2.Height - R_Y) / 2
            g.DrawRectangle(penGreen1, Leftalg + mox, Topalg + moy, R_X, R_Y)
            p.EndCap = Drawing2D.LineCap.ArrowAnchor
            Dim Chieu_X As Integer
            Dim Chieu_Y As Integer
            If Liv_X.Items.Count > 0 Then
                For i As Integer = 0 To Liv_X.Items.Count - 1 'Ve duong cot

                    g.DrawLine(penCadet, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + 50 + moy)
                    g.DrawLine(penGreen2, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, Topalg + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + moy)
                    If i < Liv_X.Items.Count - 1 Then
                        g.DrawLine(p, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + 40 + moy, CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + 40 + moy)
                        g.DrawLine(p, CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + 40 + moy, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + mox, PictureBox2.Height - Topalg + 40 + moy)
                        g.DrawString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, _
                                               CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u) + (CInt(Leftalg + Liv_X.Items(i + 1).SubItems(2).Text * u - 5) - CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - 5) - g.MeasureString(Liv_X.Items(i + 1).SubItems(1).Text, Liv_X.Font).Width) / 2 + mox, _
                                               PictureBox2.Height - Topalg + 40 - 14 + moy)

                    End If

                    Chieu_X = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Width
                    Chieu_Y = g.MeasureString(Liv_X.Items(i).Text, Liv_X.Font).Height
                    g.DrawEllipse(penGreen1, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + mox, PictureBox2.Height - Topalg + 53 + moy, Math.Max(Chieu_X, Chieu_Y) + 4, Math.Max(Chieu_X, Chieu_Y) + 4)
                    g.DrawString(Liv_X.Items(i).Text, Liv_X.Font, Brushes.Cyan, CInt(Leftalg + Liv_X.Items(i).SubItems(2).Text * u - Chieu_X / 2) + mox, _
                                               PictureBox2.Height - Topalg + 53 + (Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_Y) / 2 + moy)
                Next
            End If
            If Liv_H.Items.Count > 0 Then


                For i As Integer = 0 To Liv_H.Items.Count - 1 'Ve duong cot
                    ' Level height 0 lies on the frame bottom, and higher levels move up by height
                    ' * u pixels.
                    g.DrawLine(penCadet, Leftalg - 50 + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy, Leftalg + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy)
                    g.DrawLine(penGreen2, Leftalg + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy, PictureBox2.Width - Leftalg + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy)
                    If i < Liv_H.Items.Count - 1 Then
                        g.DrawLine(p, Leftalg - 40 + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy, Leftalg - 40 + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i + 1).SubItems(2).Text * u) + moy)
                        g.DrawLine(p, Leftalg - 40 + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i + 1).SubItems(2).Text * u) + moy, Leftalg - 40 + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + moy)
                        Using s As StringFormat = New StringFormat
                        s.FormatFlags = StringFormatFlags.DirectionVertical
                        g.DrawString(Liv_H.Items(i + 1).SubItems(1).Text, Liv_X.Font, Brushes.Cyan, _
                                                (Leftalg - 40 + mox), _
                                                CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) + (CInt(PictureBox2.Height - Topalg - Liv_H.Items(i + 1).SubItems(2).Text * u) - CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u) - g.MeasureString(Liv_H.Items(i + 1).SubItems(1).Text, Liv_H.Font).Width) / 2 + moy, s)
                        End Using

                    End If
                    Chieu_X = g.MeasureString(Liv_H.Items(i).Text, Liv_X.Font).Width
                    Chieu_Y = g.MeasureString(Liv_H.Items(i).Text, Liv_X.Font).Height
                    g.DrawEllipse(penGreen1, Leftalg - 50 - 3 - (Math.Max(Chieu_X, Chieu_Y) + 4) + mox, CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + moy, Math.Max(Chieu_X, Chieu_Y) + 4, Math.Max(Chieu_X, Chieu_Y) + 4)
                    g.DrawString(Liv_H.Items(i).Text, Liv_H.Font, Brushes.Cyan, (Leftalg - 50 - 3 - (Math.Max(Chieu_X, Chieu_Y) + 4)) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_X) / 2 + mox), CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_Y) / 2 + moy))
                    ' The level caption sits 50 px further left and 50 px higher than the text
                    ' inside the circle.
                    g.DrawString("Tầng " & Liv_H.Items(i).Text, Liv_H.Font, Brushes.Cyan, (Leftalg - 50 - 50 - 3 - (Math.Max(Chieu_X, Chieu_Y) + 4)) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_X) / 2 + mox), CInt(PictureBox2.Height - Topalg - Liv_H.Items(i).SubItems(2).Text * u - (Math.Max(Chieu_X, Chieu_Y) + 4) / 2) + ((Math.Max(Chieu_X, Chieu_Y) + 4 - Chieu_Y) / 2 + moy) - 50)

                Next
            End If
        Catch ex As Exception
        Finally
            p.Dispose()
            penCadet.Dispose()
            penGreen1.Dispose()
            penGreen2.Dispose()
        End Try


    End Sub

End Module
