' Draws two elevation views in AutoCAD with the plan's level and grid data, one for the X axes and
' one for the Y axes, laid out side by side above the base point pt. Drawwing_Axis1 reads the list
' views Liv_H, Liv_X and Liv_Y, where column 2 holds each row's coordinate and column 0 its label.
' It takes each list's last coordinate as the overall extent. It then makes three passes: level
' lines, dimensions and elevation markers; X grid lines with bubbles; and Y grid lines with
' bubbles.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Public Sub Drawwing_Axis1()


        ' Without any level there is no height to draw, so nothing is drawn.
        If Liv_H.Items.Count = 0 Then
            Exit Sub
        Else

            ' From here on, any failing parse or drawing call is skipped and drawing continues
            ' with the next statement.
            On Error Resume Next

            ' The last row's coordinate is taken as the total extent, so each list is expected in
            ' ascending order. Double.Parse results are rounded into Integer.
            Dim x1 As Integer = Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text.ToString())
            Dim y1 As Integer = Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString())
            Dim h As Integer = Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text.ToString())

            Dim dX0 As Decimal = pt.X
            ' Both views share a baseline that sits y1 + 10000 above pt. For example, with pt at
            ' (0,0), x1 = 24000 and y1 = 18000, the baseline is at Y = 28000.
            Dim dY0 As Decimal = pt.Y + y1 + 10000
            ' The Y-axis view starts 10000 past the X view's width. In the example it starts at X
            ' = 34000, which leaves a 10000 gap after the X view, which ends at 24000.
            Dim dX1 As Decimal = pt.X + x1 + 10000
            Dim dY1 As Decimal = dY0

            ' Level lines and grid lines run 700 past the outermost axes at each end.
            Dim b_t As Integer = 700
            Dim d_t As Integer
            Dim ch As Integer

            Dim i, x, y, t As Integer

            For i = 0 To Liv_H.Items.Count - 1
                y = CInt(Liv_H.Items(i).SubItems(2).Text)
                ' The same level line is drawn across both views. The X view spans x1 and the Y
                ' view spans y1.
                AddlineNetDut1(CInt(dX0 - b_t), CInt(dY0 + y), CInt(dX0 + x1 + b_t), CInt(dY0 + y), "LA.TRUC", 30)
                AddlineNetDut1(CInt(dX1 - b_t), CInt(dY1 + y), CInt(dX1 + y1 + b_t), CInt(dY1 + y), "LA.TRUC", 30)

                t = 1000
                ' These give the dimension and marker offsets from the view edge: lines at 1000,
                ' story dimensions at 1800 and overall dimensions and markers at 2600.
                d_t = 800 + t
                ch = 1600 + t

                ' The last level has no level above it, so story dimensions are drawn only between
                ' consecutive rows.
                If i < Liv_H.Items.Count - 1 Then


                    Dim h1, h2, h3 As Decimal
                    h1 = Liv_H.Items(i).SubItems(2).Text
                    ' Row i+1 supplies the top of each story dimension. h3 is the level value
                    ' written beside the marker.
                    h2 = Liv_H.Items(i + 1).SubItems(2).Text
                    h3 = Liv_H.Items(i).SubItems(2).Text

                    '=== GD TRỤC X
                    'Số 1
                    AddDim_MB(CInt(dX0 - t), CInt(dY0 + h1), CInt(dX0 - t), CInt(dY0 + h2), CInt(dX0 - d_t), CInt(dY0), 90)

                    ' Only on the first pass, one overall dimension from the baseline to the top
                    ' level h is added, farther out than the story dimensions.
                    If i = 0 Then AddDim_MB(CInt(dX0 - t), CInt(dY0), CInt(dX0 - t), CInt(dY0 + h), CInt(dX0 - ch), CInt(dY0), 90)

                    'Số 2
                    AddDim_MB(CInt(dX0 + t + x1), CInt(dY0 + h1), CInt(dX0 + t + x1), CInt(dY0 + h2), CInt(dX0 + d_t + x1), CInt(dY0), 90)

                    If i = 0 Then AddDim_MB(CInt(dX0 + t + x1), CInt(dY0), CInt(dX0 + t + x1), CInt(dY0 + h), CInt(dX0 + ch + x1), CInt(dY0), 90)


                    'Ghi diểm Cao Độ
                    'trục hiện hữu bên trái (Số 1)
                    KhoiTao("CAODO1")
                    ' The level marker sits 2600 right of the X view's right edge. Its text is
                    ' offset 450 right and 250 up.
                    mdl_steel.Insert_Blog(New Point3d(ch + x1 + dX0, y + dY0, 0), "CAODO1")
                    Addtext(ch + x1 + 450 + dX0, y + 250 + dY0, 250, h3, "LA.TEXT", 0.7)

                    'trục hiện hữu bên trái (Cao độ thiết kế)
                    If i = 0 Then mdl_steel.Insert_Blog(New Point3d(ch + x1 + dX0, h + dY0, 0), "CAODO1")
                    If i = 0 Then Addtext(ch + x1 + 450 + dX0, h + 250 + dY0, 250, h, "LA.TEXT", 0.7)

                    '=======Trục im phuơng Y
                    'Số 1
                    AddDim_MB(CInt(dX1 - t), CInt(dY1 + h1), CInt(dX1 - t), CInt(dY1 + h2), CInt(dX1 - d_t), CInt(dY1), 90)

                    If i = 0 Then AddDim_MB(CInt(dX1 - t), CInt(dY1), CInt(dX1 - t), CInt(dY1 + h), CInt(dX1 - ch), CInt(dY1), 90)

                    'Số 2
                    AddDim_MB(CInt(dX1 + t + y1), CInt(dY1 + h1), CInt(dX1 + t + y1), CInt(dY1 + h2), CInt(dX1 + d_t + y1), CInt(dY1), 90)

                    If i = 0 Then AddDim_MB(CInt(dX1 + t + y1), CInt(dY1), CInt(dX1 + t + y1), CInt(dY1 + h), CInt(dX1 + ch + y1), CInt(dY1), 90)

                    'Ghi diểm Cao Độ
                    'trục hiện hữu bên phải (Số 2)
                    KhoiTao("CAODO1")
                    mdl_steel.Insert_Blog(New Point3d(ch + y1 + dX1, y + dY1, 0), "CAODO1")
                    Addtext(ch + y1 + 450 + dX1, y + 250 + dY1, 250, h3, "LA.TEXT", 0.7)

                    'trục hiện hữu bên Phải ( Cao độ thiết kế)
                    If i = 0 Then mdl_steel.Insert_Blog(New Point3d(ch + y1 + dX1, h + dY1, 0), "CAODO1")
                    If i = 0 Then Addtext(ch + y1 + 450 + dX1, h + 250 + dY1, 250, h, "LA.TEXT", 0.7)

                End If


                '/////////////////////////////////
                Dim n_ngu As String = "TẦNG " & Liv_H.Items(i - 1).SubItems(0).Text
                ' The floor label uses the previous row's name and elevation and is placed 1680
                ' above that elevation, right of each view.
                Dim n_h As Integer = Liv_H.Items(i - 1).SubItems(2).Text

                'Tên Tầng
                Addtext(CInt(dX0 + ch + 410 + x1), CInt(dY0 + n_h - 120 + 1800), 300, n_ngu, "LA.TEXT", 0.7)

                'Tên Tầng
                Addtext(CInt(dX1 + ch + 410 + y1), CInt(dY1 + n_h - 120 + 1800), 300, n_ngu, "LA.TEXT", 0.7)

            Next

            For i = 0 To Liv_X.Items.Count - 1
                x = CInt(Liv_X.Items(i).SubItems(2).Text)
                ' Each grid line spans the full height h plus 700 at both ends.
                AddlineNetDut1(CInt(dX0 + x), CInt(dY0 - b_t), CInt(dX0 + x), CInt(dY0 + h + b_t), "LA.TRUC", 30)

                t = 1000
                d_t = 800 + t
                ch = 1600 + t
                'Kích Thước--------------------------
                If i < Liv_X.Items.Count - 1 Then
                    Dim xa, xb As Decimal
                    xa = Liv_X.Items(i).SubItems(2).Text
                    xb = Liv_X.Items(i + 1).SubItems(2).Text

                    ' Spacings between neighbouring axes go 1800 below the baseline. The overall
                    ' width x1 goes 2600 below, once.
                    AddDim_MB(CInt(dX0 + xa), CInt(dY0 - t), CInt(dX0 + xb), CInt(dY0 - t), CInt(dX0), CInt(dY0 - d_t), 0)
                    If i = 0 Then AddDim_MB(CInt(dX0), CInt(dY0 - t), CInt(dX0 + x1), CInt(dY0 - t), CInt(dX0), CInt(dY0 - ch), 0)

                End If
                NewProject("TY2", "Data\Template.dwg")
                ' The TY2 bubble goes 2600 below the baseline at the axis position, with the view
                ' origin passed separately.
                Insert_Block1(x, -ch, "TY2", CInt(dX0), CInt(dY0))
                Dim truc_x As String = Liv_X.Items(i).SubItems(0).Text
                ' The axis label is shifted 110 left and 610 below the bubble point.
                Addtext(CInt(dX0 + x - 110), CInt(dY0 - ch - 610), 300, truc_x, "LA.TEXT", 0.7)


            Next

            For i = 0 To Liv_Y.Items.Count - 1
                y = CInt(Liv_Y.Items(i).SubItems(2).Text)
                AddlineNetDut1(CInt(dX1 + y), CInt(dY1 - b_t), CInt(dX1 + y), CInt(dY1 + h + b_t), "LA.TRUC", 30)

                t = 1000
                d_t = 800 + t
                ch = 1600 + t
                'Kích Thước--------------------------
                If i < Liv_Y.Items.Count - 1 Then
                    Dim ya, yb As Decimal
                    ya = Liv_Y.Items(i).SubItems(2).Text
                    yb = Liv_Y.Items(i + 1).SubItems(2).Text

                    AddDim_MB(CInt(dX1 + ya), CInt(dY1 - t), CInt(dX1 + yb), CInt(dY1 - t), CInt(dX1), CInt(dY1 - d_t), 0)
                    If i = 0 Then AddDim_MB(CInt(dX1), CInt(dY1 - t), CInt(dX1 + y1), CInt(dY1 - t), CInt(dX1), CInt(dY1 - ch), 0)

                End If
                ' This reuses TY2, which the X loop already prepared with NewProject, and places
                ' the bubbles on the Y view at the same depth.
                Insert_Block1(y, -ch, "TY2", CInt(dX1), CInt(dY1))

                Dim truc_y As String = Liv_Y.Items(i).SubItems(0).Text

                Addtext(CInt(dX1 + y - 110), CInt(dY1 - ch - 610), 300, truc_y, "LA.TEXT", 0.7)
            Next
        End If
    End Sub
End Class
