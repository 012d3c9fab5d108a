' Draws a scaled preview sketch of the axes listed in Liv_MB onto PicMB, and redraws it when
' btn_ThemTrucMB is clicked. The horizontal scale comes from the total span: the left margin in
' txt_Trai, plus the last item's position in sub-item 2, plus the right margin in txt_Phai. The
' vertical scale reuses that scale, capped so the fixed stacked heights h0 to h3 fit. main draws
' in a fixed order: the baseline, per-axis lines with circled names, the outer edges and slopes,
' each item's width outline and dimension, spacing dimensions between neighbours, and the two
' margin dimensions. Every coordinate is offset by mox and moy and measured upward from a baseline
' algbottom pixels above the bottom of PicMB.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports sxcad.SharedFunctions

Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

#If False Then ' declared again by 014's frm_MongBang pieces, which the build takes
    ''' <summary>
    ''' Holds the picture that every drawing call in main targets; its Width and Height set both the
    ''' scale and the bottom reference.
    ''' </summary>
    Friend WithEvents PicMB As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Pixel gap between the bottom of PicMB and the baseline; all heights are measured up from it.
    ''' </summary>
    Dim algbottom As Integer
    ''' <summary>
    ''' Pixel x of the left outer edge of the sketch.
    ''' </summary>
    Dim algleft As Integer
    ''' <summary>
    ''' Pen colour for the baseline, outline and slopes; main sets it to YellowGreen.
    ''' </summary>
    Dim color As System.Drawing.Color
    ''' <summary>
    ''' First of four stacked heights in drawing units; main sets 400, 200, 250 and 350, with h3 at
    ''' the bottom and h0 on top.
    ''' </summary>
    Dim h0 As Double
    Dim h1 As Double
    Dim h2 As Double
    Dim h3 As Double
    ''' <summary>
    ''' Multiplier on the horizontal scale; main sets it to 1.
    ''' </summary>
    Dim k As Integer
    ''' <summary>
    ''' Pixel offsets added to every x and y coordinate, so changing them shifts the whole sketch.
    ''' </summary>
    Dim mox As Integer
    Dim moy As Integer
#End If

    ''' <summary>
    ''' The layout constants are reset at the start of every call, so any earlier change to them is
    ''' overwritten before drawing.
    ''' </summary>
    Public Sub main()
        algbottom = 60
        algleft = 50
        color = System.Drawing.Color.YellowGreen
        h0 = 400
        h1 = 200
        h2 = 250
        h3 = 350
        k = 1
        ' Called before anything is drawn; every shape after it goes through g, and when the list
        ' is empty this is all main does.
        Call newbitmap(PicMB)
        If Liv_MB.Items.Count > 0 Then
            ' 100 px are held back in each direction for algleft and the label rows around the
            ' sketch.
            Dim widthPic As Integer = PicMB.Width - 100
            Dim heightPic As Integer = PicMB.Height - 100
            Dim l As Integer
            Dim nhom As Double
            Dim ti_le_nhom As Double
            Try
                ' Val reads the leading number of each text, so blank or non-numeric text counts
                ' as 0, and the Double sum is rounded into the Integer l. For example, margins of
                ' 1000 and 1000 with the last axis at 6000 give l = 8000, the full drawn width.
                l = Val(txt_Trai.Text) + Val(txt_Phai.Text) + Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text)
                ' A zero total would divide by zero in the next line, so main stops here, leaving
                ' only what newbitmap produced.
                If l = 0 Then Exit Sub
                ' Pixels per unit horizontally: with widthPic 400 and l 8000, nhom is 0.05, so the
                ' whole span is 400 px wide before the algleft shift; k scales this further.
                nhom = widthPic / l * k
                ' Heights use the same scale, so the sketch is not distorted, unless that would not
                ' fit heightPic. With the numbers above, the full height of 1200 units becomes 75 px.
                ti_le_nhom = Math.Min(nhom, heightPic / (h0 + h1 + h2 + h3))
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ''**************duong ke nam ngang ben duoi men dam
            g.DrawLine(New Pen(color, 2), algleft + mox, PicMB.Height - algbottom + moy, algleft + CInt(l * nhom) + mox, PicMB.Height - algbottom + moy)

            ' Each axis line sits at algleft plus the left margin plus that item's position, all
            ' times nhom. It runs from the label row 28 px above the bottom up to 150 units above
            ' the top of the stacked heights.
            For i As Integer = 0 To Liv_MB.Items.Count - 1
                g.DrawLine(Pens.DimGray, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - 28 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3 + 150) * ti_le_nhom) + moy)

                Dim daina As Integer

                ' The name is centred on the axis line by shifting it left by half its measured
                ' width.
                daina = g.MeasureString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim caocua As Integer = g.MeasureString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                g.DrawString(Liv_MB.Items(i).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - daina / 2 + mox, PicMB.Height - 28 + 6 + moy)

                ' The rectangle is square, with side max(width + 6, height + 6), so DrawEllipse
                ' gives a circle roughly centred on the name; a name 10 px wide and 13 px tall
                ' gets a 19 px circle.
                Dim rec As New Rectangle(algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - Math.Max(daina + 6, caocua + 6) / 2 + mox, PicMB.Height - 28 + 5 - (Math.Max(daina + 6, caocua + 6) - caocua) / 2 + moy, Math.Max(daina + 6, caocua + 6), Math.Max(daina + 6, caocua + 6))
                g.DrawEllipse(New Pen(Color.YellowGreen, 1), rec)

            Next

            '****************duong gia phai

            g.DrawLine(New Pen(color, 2), algleft + mox, PicMB.Height - algbottom + moy, algleft + mox, CInt(PicMB.Height - algbottom - h3 * ti_le_nhom) + moy)
            ' The right edge mirrors the left one drawn just before; both rise from the baseline
            ' to height h3, at x = 0 and x = l.
            g.DrawLine(New Pen(color, 2), algleft + CInt(l * nhom) + mox, PicMB.Height - algbottom + moy, algleft + CInt(l * nhom) + mox, CInt(PicMB.Height - algbottom - h3 * ti_le_nhom) + moy)

            '*************duong thep ta luy
            Dim pS As Pen = New Pen(Color.CadetBlue, 1)
            ' pS is only used by the margin dimensions at the end of main.
            pS.EndCap = Drawing2D.LineCap.ArrowAnchor
            '*************duong thep ta luy
            g.DrawLine(New Pen(Color.CadetBlue), algleft + mox, PicMB.Height - 28 + moy, algleft + mox, PicMB.Height - algbottom + 10 + moy)
            ' Each short tick marks an outer edge between the label row and 10 px below the
            ' baseline, giving extension lines for the margin dimensions.
            g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(l * nhom) + mox, PicMB.Height - 28 + moy, algleft + CInt(l * nhom) + mox, PicMB.Height - algbottom + 10 + moy)

            'duong gia****************************************************************
            'Trai
            Try
                ' Left slope: from the top of the left edge at h3 up to height h3 + h2, at the
                ' left margin minus half the first item's width in sub-item 3.
                g.DrawLine(New Pen(color, 2), algleft + mox, CInt(PicMB.Height - algbottom - h3 * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom - CInt(Val(Liv_MB.Items(0).SubItems.Item(3).Text) * nhom / 2)) + mox, CInt(PicMB.Height - algbottom - (h3 + h2) * ti_le_nhom) + moy)

                ' Right slope mirrors it: from the right edge at h3 up to h3 + h2, at l minus the
                ' right margin plus half the last item's width.
                g.DrawLine(New Pen(color, 2), algleft + CInt(l * nhom) + mox, CInt(PicMB.Height - algbottom - h3 * ti_le_nhom) + moy, algleft + CInt(l * nhom) - CInt(Val(txt_Phai.Text) * nhom) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h3 + h2) * ti_le_nhom) + moy)
                ' The left outline then rises vertically from h3 + h2 to the top at h0 + h1 + h2 +
                ' h3; the next line does the same on the right.
                g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom - CInt(Val(Liv_MB.Items(0).SubItems.Item(3).Text) * nhom / 2)) + mox, CInt(PicMB.Height - algbottom - (h3 + h2) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom - CInt(Val(Liv_MB.Items(0).SubItems.Item(3).Text) * nhom / 2)) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
                'Phai
                g.DrawLine(New Pen(color, 2), algleft + CInt(l * nhom) - CInt(Val(txt_Phai.Text) * nhom) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h3 + h2) * ti_le_nhom) + moy, algleft + CInt(l * nhom) - CInt(Val(txt_Phai.Text) * nhom) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try


            'nhip Xuyen vang ngang cach nhau 0.8m

            For i As Integer = 0 To Liv_MB.Items.Count - 1

                ' For each item, short extension ticks from 23 to 5 px above the top mark the two
                ' sides of its width, at the centre plus or minus half of sub-item 3. The arrows
                ' drawn later span between these ticks.
                g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 23 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 5 + moy)

                ' Same tick for the left side, at the centre minus half the width.
                g.DrawLine(New Pen(Color.CadetBlue), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 23 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 5 + moy)

            Next
            ' Inner verticals run from h1 + h2 + h3 to the top. With a single item this block is
            ' skipped, and only the outer verticals drawn above remain.
            If Liv_MB.Items.Count > 1 Then
                For i As Integer = 0 To Liv_MB.Items.Count - 1
                    ' The first item gets only its right side and the last item only its left
                    ' side, because their outer sides are the outline lines already drawn; middle
                    ' items get both.
                    If i = 0 Then
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
                    ElseIf i = Liv_MB.Items.Count - 1 Then
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
                    Else
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
                        g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)
                    End If
                Next

            End If
            ' Joins the right side of each item to the left side of the next at height h1 + h2 +
            ' h3. The upper bound Count - 2 keeps i + 1 in range, so a single item draws nothing
            ' here.
            For i As Integer = 0 To Liv_MB.Items.Count - 2
                g.DrawLine(New Pen(color, 2), algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i + 1).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i + 1).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h1 + h2 + h3) * ti_le_nhom) + moy)
            Next

            For i As Integer = 0 To Liv_MB.Items.Count - 1
                ' Magenta line across each item's width along the top edge.
                g.DrawLine(Pens.Magenta, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) + moy)

                Dim p As Pen = New Pen(Color.CadetBlue, 1)
                p.EndCap = Drawing2D.LineCap.ArrowAnchor
                ' Two arrows over the same segment 18 px above the top, one pointing each way,
                ' form a double-headed width dimension. The DrawString below centres sub-item 3
                ' above it, with the text's bottom 20 px above the top.
                g.DrawLine(p, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 18 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 18 + moy)
                g.DrawLine(p, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 18 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - CInt(Val(Liv_MB.Items(i).SubItems.Item(3).Text) * nhom / 2) + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 18 + moy)

                Dim daina As Integer = g.MeasureString(Liv_MB.Items(i).SubItems.Item(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim caocua As Integer = g.MeasureString(Liv_MB.Items(i).SubItems.Item(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                g.DrawString(Liv_MB.Items(i).SubItems.Item(3).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) - daina / 2 + mox, CInt(PicMB.Height - algbottom - (h0 + h1 + h2 + h3) * ti_le_nhom) - 20 - caocua + moy)

            Next

            ' Spacing dimensions between neighbouring axes sit 25 px below the baseline and are
            ' drawn as two opposed arrows, like the width dimensions.
            For i As Integer = 0 To Liv_MB.Items.Count - 2
                Dim p As Pen = New Pen(Color.CadetBlue, 1)
                p.EndCap = Drawing2D.LineCap.ArrowAnchor
                g.DrawLine(p, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i + 1).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(p, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i + 1).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy)


                Dim daina As Integer = g.MeasureString(Liv_MB.Items(i + 1).SubItems.Item(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim caocua As Integer = g.MeasureString(Liv_MB.Items(i + 1).SubItems.Item(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                ' The label is sub-item 1 of the later item, centred at the midpoint of the two
                ' positions and set just above the axis-name row. For example, positions 0 and
                ' 3000 at nhom 0.05 put it 75 px right of the first axis line.
                g.DrawString(Liv_MB.Items(i + 1).SubItems.Item(1).Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, algleft + Val(txt_Trai.Text) * nhom + CInt((Val(Liv_MB.Items(i).SubItems.Item(2).Text) * nhom + Val(Liv_MB.Items(i + 1).SubItems.Item(2).Text) * nhom) / 2) - daina / 2 + mox, PicMB.Height - 28 - 7 - caocua + moy)
            Next
            Try
                ' Margin dimensions: the left one runs from the outer edge to the first axis and
                ' the right one from the last axis to x = l. Both sit on the same row as the
                ' spacing dimensions and use pS.
                g.DrawLine(pS, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(0).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy, algleft + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(pS, algleft + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(0).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy)

                g.DrawLine(pS, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(l * nhom) + mox, PicMB.Height - algbottom + 25 + moy)
                g.DrawLine(pS, algleft + CInt(l * nhom) + mox, PicMB.Height - algbottom + 25 + moy, algleft + CInt(Val(txt_Trai.Text) * nhom) + CInt(Val(Liv_MB.Items(Liv_MB.Items.Count - 1).SubItems.Item(2).Text) * nhom) + mox, PicMB.Height - algbottom + 25 + moy)

                Dim daina As Integer = g.MeasureString(txt_Trai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                Dim daina3 As Integer = g.MeasureString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Width
                ' The height of txt_Phai's text positions both margin labels, and each label is
                ' centred in its own segment.
                Dim caocua As Integer = g.MeasureString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular)).Height
                g.DrawString(txt_Trai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, algleft + Val(txt_Trai.Text) * nhom / 2 - daina / 2 + mox, PicMB.Height - 28 - 7 - caocua + moy)
                g.DrawString(txt_Phai.Text, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), Brushes.Cyan, algleft + CInt(l * nhom) - Val(txt_Phai.Text) * nhom / 2 - daina3 / 2 + mox, PicMB.Height - 28 - 7 - caocua + moy)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Redraws the preview right after THEM_LISTVIEW, so the sketch matches Liv_MB as that call
    ''' leaves it.
    ''' </summary>
    Private Sub btn_ThemTrucMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ThemTrucMB.Click
        Call THEM_LISTVIEW()
        Call main()
    End Sub

End Class
