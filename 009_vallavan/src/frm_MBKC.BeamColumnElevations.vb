' Draws two beam-and-column elevations and two beam schedule tables from the grid rows held in the
' Liv_X, Liv_Y and Liv_H list views, and attaches a summary data record and a quantity polyline at
' pt. Cell text is read and converted to Decimal, combined into coordinates, and passed to
' Addline1 and AddTextSXC. Each drawing gets its own origin offset from pt, so the X-direction
' section, the Y-direction section and the two tables sit side by side above and to the right of
' pt. The list views and pt are the only state read. Any conversion or index failure jumps to one
' error handler that shows a message box.
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Goes through every pair of adjacent X rows, Y rows and level rows and draws the span between
    ''' them. It reads sub-item 2 as a coordinate, sub-items 3 to 5 as member sizes and sub-item 0
    ''' as a numeric row label.
    ''' </summary>
    Public Sub vedam_vecot()
        ' An empty Liv_H leaves silently. An empty Liv_X or Liv_Y gets past this check and fails
        ' at Items(-1) below, which ends in the error message.
        If Liv_H.Items.Count = 0 Then Exit Sub

        ' From here on, a failing statement stops drawing and the error is shown. A blank or
        ' non-numeric cell is reported instead of being drawn as a stale or zero value.
        On Error GoTo loi_du_lieu
        ' The last row's coordinate is taken as the far edge in each direction. For example, X
        ' rows at 0, 6000 and 12000 give DaiTong_X = 12000. Double.Parse follows the current
        ' culture's decimal separator.
        Dim DaiTong_X As Decimal = Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems.Item(2).Text.ToString)
        Dim DaiTong_Y As Decimal = Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems.Item(2).Text.ToString)
        Dim CaoDo_H As Decimal = Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems.Item(2).Text.ToString)
        ' The first row's coordinates are the start edges. H1 is also used as the ground line
        ' height.
        Dim X1 As Decimal = Double.Parse(Liv_X.Items(0).SubItems.Item(2).Text.ToString)
        Dim Y1 As Decimal = Double.Parse(Liv_Y.Items(0).SubItems.Item(2).Text.ToString)
        Dim H1 As Decimal = Double.Parse(Liv_H.Items(0).SubItems.Item(2).Text.ToString)

        ' The sections are placed 10000 above the top of the plan. With pt at (0,0), DaiTong_X =
        ' 12000 and DaiTong_Y = 9000, MX is at (0,19000) and MY is at (22000,19000).
        Dim MX_X As Decimal = pt.X, MX_Y As Decimal = pt.Y + DaiTong_Y + 10000
        Dim MY_X As Decimal = pt.X + DaiTong_X + 10000, MY_Y As Decimal = MX_Y
        ' The text origin of the tables is 500 below the plan's top edge, at the same X as MY.
        Dim Blx As Decimal = pt.X + DaiTong_X + 10000, Bly As Decimal = pt.Y + DaiTong_Y - 500
        ' The grid of the tables is shifted 200 left and down from the text origin. Each text item
        ' therefore sits 200 inside its cell's left and bottom borders.
        Dim Blx_2 As Decimal = pt.X + DaiTong_X + 10000 - 200, Bly_2 As Decimal = pt.Y + DaiTong_Y - 500 - 200
        'Ve mat bang
        For i = 0 To Liv_X.Items.Count - 1
            For j = 0 To Liv_Y.Items.Count - 1
                For k = 0 To Liv_H.Items.Count - 1
                    ' Together with the next two tests, this runs the body only when i, j and k
                    ' each have a following row. With 4 X rows, 3 Y rows and 5 levels the body
                    ' runs 3*2*4 = 24 times. A list with a single row draws nothing here.
                    If i < Liv_X.Items.Count - 1 Then
                        If j < Liv_Y.Items.Count - 1 Then
                            If k < Liv_H.Items.Count - 1 Then
                                ' The text converts implicitly to Decimal. A blank or non-numeric
                                ' cell raises an error that reaches the handler.
                                Dim Tocdo_X1 As Decimal = Liv_X.Items(i).SubItems.Item(2).Text
                                Dim Tocdo_X2 As Decimal = Liv_X.Items(i + 1).SubItems.Item(2).Text
                                ' Sub-item 4 of the far X row is used as the beam depth below the
                                ' floor line.
                                Dim Bdam_X2 As Decimal = Liv_X.Items(i + 1).SubItems.Item(4).Text
                                Dim Hdam_X2 As Decimal = Liv_X.Items(i + 1).SubItems.Item(3).Text
                                '------Ve phia duoi van khuon        'cao do (k = 0)   '2 Mat ngoai listview(k+1,k) ,(k+1=2)
                                Dim Tocdo_H1 As Decimal = Liv_H.Items(k).SubItems.Item(2).Text  '3.9
                                ' Each pass covers the storey between level k and level k+1. The
                                ' beam drawn sits at the upper level.
                                Dim Tocdo_H2 As Decimal = Liv_H.Items(k + 1).SubItems.Item(2).Text  '5.15
                                Dim Tdam_H2 As Decimal = Liv_H.Items(k + 1).SubItems.Item(3).Text
                                ' Sub-item 5 of the upper level shifts every X position left.
                                ' Sub-item 3 is the gap between the two column face lines.
                                Dim Bdam_H2 As Decimal = Liv_H.Items(k + 1).SubItems.Item(5).Text

                                'Ve mat hien truoc
                                Dim TD1X1 As Decimal = Tocdo_X1 + Tdam_H2 - Bdam_H2
                                Dim TD1Y1 As Decimal = Tocdo_H2
                                ' Worked example: Tocdo_X1 = 0, Tocdo_X2 = 6000, Tdam_H2 = 400,
                                ' Bdam_H2 = 200, Tocdo_H2 = 3900 and Bdam_X2 = 500. The beam top
                                ' runs from 200 to 5800 at 3900, and its bottom runs at 3400.
                                Dim TD1X2 As Decimal = Tocdo_X2 - Bdam_H2
                                Dim TD1Y2 As Decimal = Tocdo_H2
                                Dim TD2X1 As Decimal = TD1X1
                                Dim TD2Y1 As Decimal = Tocdo_H2 - Bdam_X2
                                Dim TD2X2 As Decimal = TD1X2
                                Dim TD2Y2 As Decimal = TD2Y1
                                ' Coordinates are relative to MX. Layer LA.TD holds beam edges,
                                ' LA.BT holds columns and table lines, and LA.MC holds the ground
                                ' line.
                                Addline1(TD1X1, TD1Y1, TD1X2, TD1Y2, "LA.TD", MX_X, MX_Y)
                                Addline1(TD2X1, TD2Y1, TD2X2, TD2Y2, "LA.TD", MX_X, MX_Y)
                                ' This draws the roof line at CaoDo_H across the whole width.
                                Addline1(X1 - Bdam_H2, CaoDo_H, DaiTong_X + Tdam_H2 - Bdam_H2, CaoDo_H, "LA.TD", MX_X, MX_Y)
                                ' The ground line at H1 extends 2000 past the building at each
                                ' end.
                                Addline1(X1 - Bdam_H2 - 2000, H1, DaiTong_X + Tdam_H2 - Bdam_H2 + 2000, H1, "LA.MC", MX_X, MX_Y)
                                'Ve mat hien truoc

                                '-------Ve be dam
                                Dim TD1X1_2 As Decimal = Tocdo_X2 - Bdam_H2
                                ' Column face lines run from the lower level up to the beam
                                ' underside. With the numbers above, they run from Tocdo_H1 to
                                ' 3400, so they stop at the beam bottom line.
                                Dim TD1Y1_2 As Decimal = Tocdo_H1
                                Dim TD1X2_2 As Decimal = TD1X1_2
                                Dim TD1Y2_2 As Decimal = Tocdo_H2 - Bdam_X2

                                ' The second face line is Tdam_H2 to the right of the first, which
                                ' gives the column at the far row its width.
                                Dim TD2X1_2 As Decimal = Tocdo_X2 + Tdam_H2 - Bdam_H2
                                Dim TD2Y1_2 As Decimal = TD1Y1_2
                                Dim TD2X2_2 As Decimal = TD2X1_2
                                Dim TD2Y2_2 As Decimal = TD1Y2_2

                                Addline1(TD1X1_2, TD1Y1_2, TD1X2_2, TD1Y2_2, "LA.BT", MX_X, MX_Y)
                                Addline1(TD2X1_2, TD2Y1_2, TD2X2_2, TD2Y2_2, "LA.BT", MX_X, MX_Y)
                                ' This draws the right face of the column at the span's start row,
                                ' between the same heights.
                                Dim TD4X1_2 As Decimal = Tocdo_X1 + Tdam_H2 - Bdam_H2
                                Addline1(TD4X1_2, TD2Y1_2, TD4X1_2, TD2Y2_2, "LA.BT", MX_X, MX_Y)
                                ' These two outer verticals span the full height, from H1 to
                                ' CaoDo_H. The second one matches the x of the roof line's right
                                ' end.
                                Addline1(H1 - Bdam_H2, H1, H1 - Bdam_H2, CaoDo_H, "LA.BT", MX_X, MX_Y)
                                Addline1(DaiTong_X + Tdam_H2 - Bdam_H2, H1, DaiTong_X + Tdam_H2 - Bdam_H2, CaoDo_H, "LA.BT", MX_X, MX_Y)
                                '-------Ve be dam

                                'Ve MC LC Hanh lang MX
                                Dim Tocdo_Y1 As Decimal = Liv_Y.Items(j).SubItems.Item(2).Text
                                Dim Tocdo_Y2 As Decimal = Liv_Y.Items(j + 1).SubItems.Item(2).Text
                                Dim Bdam_Y2 As Decimal = Liv_Y.Items(j + 1).SubItems.Item(4).Text
                                ' These are the same level values as those read for the
                                ' X-direction section.
                                Dim Tocdo_H1y As Decimal = Liv_H.Items(k).SubItems.Item(2).Text
                                Dim Tocdo_H2y As Decimal = Liv_H.Items(k + 1).SubItems.Item(2).Text
                                Dim Tdam_H2y As Decimal = Liv_H.Items(k + 1).SubItems.Item(3).Text
                                Dim Bdam_H2y As Decimal = Liv_H.Items(k + 1).SubItems.Item(5).Text
                                'Ve mat hien truoc
                                Dim TD1X1_3 As Decimal = Tocdo_Y1 + Tdam_H2y - Bdam_H2y
                                Dim TD1Y1_3 As Decimal = Tocdo_H2y
                                Dim TD1X2_3 As Decimal = Tocdo_Y2 - Bdam_H2y
                                Dim TD1Y2_3 As Decimal = Tocdo_H2y
                                Dim TD2X1_3 As Decimal = TD1X1_3
                                Dim TD2Y1_3 As Decimal = Tocdo_H2y - Bdam_Y2
                                Dim TD2X2_3 As Decimal = TD1X2_3
                                Dim TD2Y2_3 As Decimal = TD2Y1_3
                                ' This is drawn at the MY origin, so the Y-direction section sits
                                ' DaiTong_X + 10000 to the right of the X-direction section.
                                Addline1(TD1X1_3, TD1Y1_3, TD1X2_3, TD1Y2_3, "LA.TD", MY_X, MY_Y)
                                Addline1(TD2X1_3, TD2Y1_3, TD2X2_3, TD2Y2_3, "LA.TD", MY_X, MY_Y)
                                Addline1(Y1 - Bdam_H2y, CaoDo_H, DaiTong_Y + Tdam_H2y - Bdam_H2y, CaoDo_H, "LA.TD", MY_X, MY_Y)
                                Addline1(Y1 - Bdam_H2y - 2000, H1, DaiTong_Y + Tdam_H2y - Bdam_H2y + 2000, H1, "LA.MC", MY_X, MY_Y)
                                'Ve mat hien truoc

                                '-------Ve be dam
                                Dim TD1X1_4 As Decimal = Tocdo_Y2 - Bdam_H2y
                                Dim TD1Y1_4 As Decimal = Tocdo_H1y
                                Dim TD1X2_4 As Decimal = TD1X1_4
                                Dim TD1Y2_4 As Decimal = Tocdo_H2y - Bdam_Y2
                                Dim TD2X1_4 As Decimal = Tocdo_Y2 + Tdam_H2y - Bdam_H2y
                                Dim TD2Y1_4 As Decimal = TD1Y1_4
                                Dim TD2X2_4 As Decimal = TD2X1_4
                                Dim TD2Y2_4 As Decimal = TD1Y2_4
                                Addline1(TD1X1_4, TD1Y1_4, TD1X2_4, TD1Y2_4, "LA.BT", MY_X, MY_Y)
                                Addline1(TD2X1_4, TD2Y1_4, TD2X2_4, TD2Y2_4, "LA.BT", MY_X, MY_Y)
                                Dim TD4X1_4 As Decimal = Tocdo_Y1 + Tdam_H2y - Bdam_H2y
                                Addline1(TD4X1_4, TD2Y1_4, TD4X1_4, TD2Y2_4, "LA.BT", MY_X, MY_Y)
                                Addline1(H1 - Bdam_H2y, H1, H1 - Bdam_H2y, CaoDo_H, "LA.BT", MY_X, MY_Y)
                                Addline1(DaiTong_Y + Tdam_H2y - Bdam_H2y, H1, DaiTong_Y + Tdam_H2y - Bdam_H2y, CaoDo_H, "LA.BT", MY_X, MY_Y)
                                '-------Ve be dam
                                'Ve MC LC Hanh lang MY

                                'Ve text bang   
                                Dim X_Max As Decimal = Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems.Item(0).Text.ToString)
                                Dim Num_Max As Decimal = Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems.Item(0).Text.ToString)
                                Dim K_Max As Decimal = Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems.Item(0).Text.ToString)

                                ' These come from the far Y row of the current span and are used
                                ' only in the data record.
                                Dim Daytong3 As Decimal = Liv_Y.Items(j + 1).SubItems.Item(4).Text
                                Dim Daytong2 As Decimal = Liv_Y.Items(j + 1).SubItems.Item(3).Text
                                Dim Num1 As String = 1        'Num Ke ben
                                ' The row number is i+2 because row 1 is written separately at y =
                                ' 600.
                                Dim Num2 As String = i + 2      'Num Ke tren

                                Dim Num1x As String = "DX" & 1        'Num Ke ben
                                ' & binds more loosely than +, so i+2 is evaluated first. For i =
                                ' 1 this gives "DX3".
                                Dim Num2x As String = "DX" & i + 2      'Num Ke tren
                                Dim BdamX As Decimal = Liv_X.Items(i + 1).SubItems.Item(4).Text
                                Dim HdamX As Decimal = Liv_X.Items(i + 1).SubItems.Item(3).Text
                                ' SL = X_Max*(K_Max-1). For example, X_Max = 5 and K_Max = 4 give
                                ' "15".
                                Dim SL As String = ((X_Max - 0) * (K_Max - 1))
                                ' The header row is at y = 1200, row 1 at 600, and the row for
                                ' span i at -600*i, so i = 0 lands at 0 and i = 1 at -600.
                                AddTextSXC(0, 1200, "STT", 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(0, 600, Num1, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(0, -600 * i, Num2, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(1000, 1200, "TÊN DẦM", 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(1000, 600, Num1x, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(1000, -600 * i, Num2x, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(2500, 1200, "Bdam", 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                ' The column headed Bdam shows sub-item 3, and the column headed
                                ' Hdam shows sub-item 4.
                                AddTextSXC(2500, 600, HdamX, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(2500, -600 * i, HdamX, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(4000, 1200, "Hdam", 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(4000, 600, BdamX, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(4000, -600 * i, BdamX, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(5500, 1200, "  SL", 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(5500, 600, SL, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                AddTextSXC(5500, -600 * i, SL, 250, "LA.TEXT", 0.7, 0, Blx, Bly)
                                'MX
                                'Lan nhat
                                Addline1(0, 600, 7000, 600, "LA.BT", Blx_2, Bly_2)
                                'Lan nay i
                                Addline1(0, -600 * i, 7000, -600 * i, "LA.BT", Blx_2, Bly_2)


                                ' These lines close the header row between 1200 and 1800.
                                Addline1(0, 1200, 7000, 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(0, 1800, 7000, 1800, "LA.BT", Blx_2, Bly_2)
                                ' The verticals run from 1800 down to -600*X_Max + 1200. X_Max = 5
                                ' gives -1800.
                                Addline1(0, 1800, 0, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(1000, 1800, 1000, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(2500, 1800, 2500, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(4000, 1800, 4000, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(5500, 1800, 5500, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)
                                Addline1(7000, 1800, 7000, -600 * X_Max + 1200, "LA.BT", Blx_2, Bly_2)

                                'Ve bang MY
                                Dim Num11 As String = 1        'Num Ke ben
                                ' This is the same numbering scheme as the X-direction table,
                                ' driven by j and labelled with "DY".
                                Dim Num2y As String = j + 2      'Num Ke tren
                                Dim Num1y As String = "DY" & 1        'Num Ke ben
                                Dim Num2yy As String = "DY" & j + 2      'Num Ke tren
                                Dim BdamY As Decimal = Liv_Y.Items(j + 1).SubItems.Item(4).Text
                                Dim HdamY As Decimal = Liv_Y.Items(j + 1).SubItems.Item(3).Text
                                Dim SLy As String = ((Num_Max - 0) * (K_Max - 1))
                                ' The Y-direction table is placed 10000 to the right of the
                                ' X-direction table.
                                AddTextSXC(0, 1200, "STT", 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(0, 600, Num11, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(0, -600 * j, Num2y, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(1000, 1200, "TÊN DẦM", 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(1000, 600, Num1y, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(1000, -600 * j, Num2yy, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(2500, 1200, "Bdam", 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(2500, 600, HdamY, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(2500, -600 * j, HdamY, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(4000, 1200, "Hdam", 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(4000, 600, BdamY, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(4000, -600 * j, BdamY, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(5500, 1200, "  SL", 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(5500, 600, SLy, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                AddTextSXC(5500, -600 * j, SLy, 250, "LA.TEXT", 0.7, 0, Blx + 10000, Bly)
                                'MY
                                'Lan nhat
                                Addline1(0, 600, 7000, 600, "LA.BT", Blx_2 + 10000, Bly_2)
                                'Lan nay i
                                Addline1(0, -600 * j, 7000, -600 * j, "LA.BT", Blx_2 + 10000, Bly_2)

                                Addline1(0, 1200, 7000, 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(0, 1800, 7000, 1800, "LA.BT", Blx_2 + 10000, Bly_2)
                                ' Num_Max sets the depth of this table's grid, just as X_Max does
                                ' for the X-direction table.
                                Addline1(0, 1800, 0, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(1000, 1800, 1000, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(2500, 1800, 2500, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(4000, 1800, 4000, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(5500, 1800, 5500, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                Addline1(7000, 1800, 7000, -600 * Num_Max + 1200, "LA.BT", Blx_2 + 10000, Bly_2)
                                'Ve text bang MX  'MC      
                                Dim PS As Decimal = K_Max - 1
                                ' For example, DaiTong_X = 12000 and HdamY = 300 give PL_TRONG =
                                ' 12300.
                                Dim PL_TRONG As Decimal = DaiTong_X + HdamY
                                Dim PL_DAI As Decimal = DaiTong_Y + HdamX
                                ' The fixed 120 is subtracted from a beam size for the two PHIMEP
                                ' lengths below.
                                Dim PHIMEP As Decimal = 120

                                Dim SLPLMx As String = (Num_Max - 0) * (K_Max - 1)
                                Dim DaiPLTrongX As String = PL_TRONG
                                Dim DaiPLDaiX As String = Daytong2
                                Dim DaiPhimepX As String = Daytong3 - PHIMEP
                                Dim SLPLMy As String = (X_Max - 0) * (K_Max - 1)
                                Dim DaiPLTrongY As String = PL_DAI
                                Dim DaiPLDaiY As String = HdamX
                                Dim DaiPhimepY As String = BdamX - PHIMEP

                                ' This is the product of the Y label, the X label and (K_Max - 1).
                                ' For example, 4*5*3 gives 60.
                                Dim TlThepPl As Decimal = (Num_Max - 0) * (X_Max - 0) * (K_Max - 1)
                                ' This is the same value as CaoDo_H.
                                Dim TlThepBtkc As Decimal = Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems.Item(2).Text.ToString)
                                ' Sub-items 3 and 4 of the upper level row.
                                Dim VLx As Decimal = Liv_H.Items(k + 1).SubItems.Item(3).Text
                                Dim VLy As Decimal = Liv_H.Items(k + 1).SubItems.Item(4).Text
                                ' Sixteen fields are joined by "^" in this fixed order. Because
                                ' only the first pass uses the record, its span values come from
                                ' row 1 of each list.
                                Dim str As String = PS & "^" & PL_TRONG & "^" & PL_DAI & "^" & PHIMEP & "^" & SLPLMx & "^" & DaiPLTrongX & "^" & DaiPLDaiX & "^" & DaiPhimepX & "^" & SLPLMy & "^" & DaiPLTrongY & "^" & DaiPLDaiY & "^" & DaiPhimepY & "^" & TlThepPl & "^" & TlThepBtkc & "^" & VLx & "^" & VLy
                                ' Only the first pass (i, j and k all 0) writes this at pt, and so
                                ' the quantity polyline below.
                                If i = 0 AndAlso j = 0 AndAlso k = 0 Then Add_Line_Xdata_MAT_BANG_KET_CAU(0, 0, 1, 0, str, pt.X, pt.Y)

                                ' Lengths are divided by 1000 for the polyline data. For example,
                                ' 12300 becomes 12.3. The String values divide through implicit
                                ' conversion.
                                Dim Canh2 As Decimal = PL_TRONG / 1000
                                Dim Canh3 As Decimal = PL_DAI / 1000
                                Dim Canh4 As Decimal = PHIMEP / 1000
                                Dim Canh8 As Decimal = DaiPLTrongX / 1000
                                Dim Canh9 As Decimal = DaiPLDaiX / 1000
                                Dim Canh10 As Decimal = DaiPhimepX / 1000
                                Dim Canh14 As Decimal = DaiPLTrongY / 1000
                                Dim Canh15 As Decimal = DaiPLDaiY / 1000
                                Dim Canh16 As Decimal = DaiPhimepY / 1000
                                Dim Canh18 As Decimal = TlThepBtkc / 1000
                                Dim Canh19 As Decimal = VLx / 1000
                                Dim Canh20 As Decimal = VLy / 1000
                                ' The same first-pass condition as the data record means one
                                ' quantity polyline per run. The values computed on the other
                                ' passes are not used.
                                If i = 0 AndAlso j = 0 AndAlso k = 0 Then Add_PL_Xdata_KL_MBKC(0, 0, 1, 0, pt.X, pt.Y, PS, Canh2, Canh3, Canh4, SLPLMx, Canh8, Canh9, Canh10, SLPLMy, Canh14, Canh15, Canh16, TlThepPl, Canh18, Canh19, Canh20)

                            End If
                        End If
                    End If
                Next
            Next
        Next
        ' This keeps a normal finish from falling into the error handler.
        Exit Sub
loi_du_lieu:
        ' Only the error text is shown. Lines and text added before the failure are not removed
        ' here.
        MsgBox(Err.Description)
    End Sub

End Class
