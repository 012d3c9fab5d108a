' Redraws a scaled elevation sketch on the drawing surface g for PicMB, built from the rows of
' Liv_MB and the two end distances typed into txt_Trai and txt_Phai. Each row supplies a label in
' its Text, a spacing label in SubItems(1), a position in SubItems(2) measured from the end of the
' left distance, and a width in SubItems(3). One scale factor is derived from the picture width
' and the total length, and it is used for vertical sizes too. Every coordinate adds mox and moy,
' so those two fields shift the whole drawing as a unit. The drawing order is base line, row
' markers, end walls and slopes, stepped outline, then dimension lines and labels.
Imports System.Drawing.Drawing2D
Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Public Sub SHOW_ANH()

        ' Drawing constants are reset on every call, so changing them anywhere else has no lasting
        ' effect. algbottom is the pixel gap between the base line and the bottom edge of the
        ' picture, and algleft is the left margin. h0, H1, H2 and h3 are heights in drawing units,
        ' stacked from h3 upward, so the full height is h0+H1+H2+h3 = 1200 units.
        algbottom = 60
        algleft = 50
        color = Color.YellowGreen
        h0 = 400
        H1 = 200
        H2 = 250
        h3 = 350
        ' k multiplies the fitted scale, and at 1 the total length fills the usable width exactly.
        k = 1

        newbitmap(PicMB)
        ' With no rows, nothing beyond newbitmap is drawn, because every later position depends on
        ' at least one row.
        If Liv_MB.Items.Count > 0 Then
            ' 100 px of the picture width is held back as margin, and cr is what remains for the
            ' total length. ch is computed but never read.
            Dim cr As Integer = PicMB.Width - 100
            Dim ch As Integer = PicMB.Height - 100
            Dim Wtong As Integer
            Dim ratio As Double
            Dim ratioH As Double
            '====================================
            Try
                ' The total length is the left distance, plus the last row's position, plus the
                ' right distance. This assumes the last row has the largest position. Val reads
                ' leading numeric text and yields 0 for text that is not a number. Because Wtong
                ' is an Integer, the Double sum is rounded when it is assigned.
                Wtong = Val(txt_Trai.Text) + Val(txt_Phai.Text) + Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text)
                ' Example: a picture 500 px wide gives cr = 400. Left 100, last position 600 and
                ' right 100 give Wtong = 800, so ratio = 0.5 px per unit. The division is floating
                ' point, so a zero Wtong yields Infinity rather than an exception, and only
                ' Autodesk runtime exceptions are caught here.
                ratio = (cr / Wtong) * k
                ' Vertical sizes reuse the horizontal scale, so the sketch keeps its proportions.
                ' With ratio 0.5, h3 = 350 units becomes 175 px above the base line.
                ratioH = ratio
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' A zero total length stops the method here, before any line is drawn with an infinite
            ' scale.
            If Wtong = 0 Then Exit Sub

            '===========================
            g.DrawLine(New Pen(color, 2), algleft + mox, PicMB.Height - algbottom + moy, algleft + CInt(Wtong * ratio) + mox, PicMB.Height - algbottom + moy)

            've ks bang
            For i As Integer = 0 To Liv_MB.Items.Count - 1
                ' The x position of row i is algleft + CInt(left*ratio) + CInt(position*ratio) +
                ' mox. With left 100, position 300 and ratio 0.5, that gives 50+50+150 = 250. This
                ' gray guide runs from 28 px above the picture bottom up to 150 units above the
                ' full stacked height.
                g.DrawLine(Pens.DimGray, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + mox, PicMB.Height - 28 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3 + 150) * ratioH)) + moy)
                ' The label is measured so that it can be centred on the row's x, and so that the
                ' circle drawn next can be sized to enclose it.
                Dim sx As Integer = g.MeasureString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim sy As Integer = g.MeasureString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                'tao text
                g.DrawString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, CSng(algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - sx / 2 + mox), PicMB.Height - 28 + 6 + moy)
                've vong tron ben trong text
                Dim rectDraw As New Rectangle(algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - System.Math.Max(sx + 6, sy + 6) / 2 + mox, PicMB.Height - 28 + 5 - ((Math.Max(sx + 6, sy + 6) - sy) / 2) + moy, Math.Max(sx + 6, sy + 6), Math.Max(sx + 6, sy + 6))
                ' The circle's diameter is the larger of the label width and label height, each
                ' plus 6 px, which keeps it round and at least as large as the label on both axes.
                g.DrawEllipse(New Pen(Color.YellowGreen, 1), rectDraw)
            Next
            'kich thuoc tuong
            g.DrawLine(New Pen(color, 2), algleft + mox, PicMB.Height - algbottom + moy, algleft + mox, CInt(PicMB.Height - algbottom - (h3 * ratioH)) + moy)
            ' The right wall sits at the far end of the total length. Together with the left wall
            ' it rises h3 units from the base line.
            g.DrawLine(New Pen(color, 2), algleft + CInt(Wtong * ratio) + mox, PicMB.Height - algbottom + moy, algleft + CInt(Wtong * ratio) + mox, CInt(PicMB.Height - algbottom - (h3 * ratioH)) + moy)
            'kich thuoc lo ke
            Dim Pen1 As New Pen(Color.CadetBlue, 1) With {
                .EndCap = LineCap.ArrowAnchor
            }
            ' These are short vertical ticks at both ends, dropping from 10 px below the base line
            ' to 28 px above the picture bottom. They serve as extension lines for the end
            ' dimensions drawn at the bottom.
            g.DrawLine(New Pen(Color.CadetBlue), algleft + mox, PicMB.Height - 28 + moy, algleft + mox, PicMB.Height - algbottom + 10 + moy)
            g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(Wtong * ratio) + mox, PicMB.Height - 28 + moy, algleft + CInt(Wtong * ratio) + mox, PicMB.Height - algbottom + 10 + moy)

            'kich thuoc thanh to
            Try

                ' The slope runs from the top of the left wall to the left edge of the first row,
                ' which is its x minus half its width, at height h3+H2. The right-hand slope
                ' mirrors this, using the last row's right edge. The rounding here is nested, so
                ' these edges can differ by a pixel from edges computed elsewhere.
                g.DrawLine(New Pen(color, 2), algleft + mox, CInt(PicMB.Height - algbottom - (h3 * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio - CInt(Val(Liv_MB.Items(0).SubItems(3).Text) * ratio / 2)) + mox, CInt(PicMB.Height - algbottom - ((h3 + H2) * ratioH)) + moy)
                g.DrawLine(New Pen(color, 2), algleft + CInt(Wtong * ratio) + mox, CInt(PicMB.Height - algbottom - (h3 * ratioH)) + moy, algleft + CInt(Wtong * ratio) - CInt(Val(txt_Phai.Text) * ratio) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h3 + H2) * ratioH)) + moy)

                ' These are verticals from the slope ends up to the full height, forming the outer
                ' sides of the first and last rows.
                g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio - CInt(Val(Liv_MB.Items(0).SubItems(3).Text) * ratio / 2)) + mox, CInt(PicMB.Height - algbottom - ((h3 + H2) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio - CInt(Val(Liv_MB.Items(0).SubItems(3).Text) * ratio / 2)) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)

                g.DrawLine(New Pen(color, 2), algleft + CInt(Wtong * ratio) - CInt(Val(txt_Phai.Text) * ratio) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h3 + H2) * ratioH)) + moy, algleft + CInt(Wtong * ratio) - CInt(Val(txt_Phai.Text) * ratio) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            ' Small ticks are drawn at both edges of each row, 5 to 23 px above the full height.
            ' They act as extension lines for the width dimensions drawn later.
            For i As Integer = 0 To Liv_MB.Items.Count - 1
                g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 23 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 5 + moy)
                g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 23 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 5 + moy)
            Next
            've thanh lung song thua
            If Liv_MB.Items.Count > 1 Then
                ' Inner edges drop from the full height down to H1+H2+h3. The first row gets only
                ' its right edge and the last row only its left edge, because their outer sides
                ' were already drawn down to h3+H2. With a single row this block is skipped, and
                ' only the outer sides remain.
                For i As Integer = 0 To Liv_MB.Items.Count - 1
                    If i = 0 Then

                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
                    ElseIf i = Liv_MB.Items.Count - 1 Then
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
                    Else
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
                    End If

                Next

            End If
            For i As Integer = 0 To Liv_MB.Items.Count - 2
                ' The right edge of each row is joined to the left edge of the next row at height
                ' H1+H2+h3, which closes the stepped outline between adjacent rows.
                g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i + 1).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i + 1).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((H1 + H2 + h3) * ratioH)) + moy)

            Next
            'ky hieu thanh lung
            For i As Integer = 0 To Liv_MB.Items.Count - 1
                ' A magenta line spans the width of each row at the full height.
                g.DrawLine(Pens.Magenta, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) + moy)
                Dim Pen As New Pen(Color.CadetBlue) With {
                    .EndCap = LineCap.ArrowAnchor
                }
                ' The same arrow pen is drawn in both directions, which puts an arrowhead at each
                ' end, because the pen only sets EndCap. The dimension sits 18 px above the full
                ' height.
                g.DrawLine(Pen, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 18 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 18 + moy)
                g.DrawLine(Pen, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 18 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - CInt(Val(Liv_MB.Items(i).SubItems(3).Text) * ratio / 2) + mox, CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 18 + moy)
                ' The width text is measured so that it can be centred on the row's x, 20 px above
                ' the full height plus its own height.
                Dim Sw As Integer = g.MeasureString(Liv_MB.Items(i).SubItems(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim Sh As Integer = g.MeasureString(Liv_MB.Items(i).SubItems(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                g.DrawString(Liv_MB.Items(i).SubItems(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, CSng(algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) - Sw / 2 + mox), CInt(PicMB.Height - algbottom - ((h0 + H1 + H2 + h3) * ratioH)) - 20 - Sh + moy)
            Next
            ' Spacing dimensions run between consecutive rows, so with n rows there are n-1 of
            ' them. Each sits 25 px below the base line and has arrowheads at both ends, made by
            ' drawing the line twice.
            For i As Integer = 0 To Liv_MB.Items.Count - 2
                Dim Pen As New Pen(Color.CadetBlue) With {
                    .EndCap = LineCap.ArrowAnchor
                }
                g.DrawLine(Pen, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i + 1).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(Pen, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i + 1).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(i).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy)
                Dim Sw As Integer = g.MeasureString(Liv_MB.Items(i + 1).SubItems(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim Sh As Integer = g.MeasureString(Liv_MB.Items(i + 1).SubItems(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                ' The label of row i+1's SubItems(1) is centred midway between the two row
                ' positions, just above the tick region near the picture bottom.
                g.DrawString(Liv_MB.Items(i + 1).SubItems(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, CSng(algleft + Val(txt_Trai.Text) * ratio + CInt((Val(Liv_MB.Items(i).SubItems(2).Text) * ratio + Val(Liv_MB.Items(i + 1).SubItems(2).Text) * ratio) / 2) - Sw / 2 + mox), PicMB.Height - 28 - 7 - Sh + moy)
            Next
            Try
                ' This end dimension runs from the left margin to the first row's position, with
                ' Pen1's arrowheads at both ends. The matching right-hand dimension follows.
                g.DrawLine(Pen1, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(0).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy, algleft + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(Pen1, algleft + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(0).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy)

                ' This dimension runs from the last row's position to the far end of the total
                ' length.
                g.DrawLine(Pen1, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Wtong * ratio) + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(Pen1, algleft + CInt(Wtong * ratio) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * ratio) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems(2).Text) * ratio) + mox, PicMB.Height - algbottom + 25 + moy)
                'ghi chu kc 2 ben
                Dim S1 As Integer = g.MeasureString(txt_Trai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim S2 As Integer = g.MeasureString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim S2h As Integer = g.MeasureString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                'tao text
                g.DrawString(txt_Trai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, CSng(algleft + (Val(txt_Trai.Text) * ratio / 2) - S1 / 2 + mox), PicMB.Height - 28 - 7 - S2h + moy)
                ' Each end label is centred on its own distance, measured from the nearest wall,
                ' using half of its scaled length. The right label uses the same height as the
                ' left one, which is based on S2h.
                g.DrawString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, CSng(algleft + CInt(Wtong * ratio) - (Val(txt_Phai.Text) * ratio / 2) - S2 / 2 + mox), PicMB.Height - 28 - 7 - S2h + moy)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
    End Sub

End Class
