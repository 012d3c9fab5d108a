' Builds the polylines for stirrups and elevation bars used by the column drawing code: a closed
' stirrup with rounded corners, straight ties with a loop round a bar at each end, and the bar
' line in a story elevation with its joggle, lap and note. Curves are approximated by points at
' 30-degree steps, where 0.5 and 0.866 are the sine and cosine of 30 degrees. Each shape is sent
' to Add_PLinec as one polyline, sized from the cover values SYS_Bar_Ao1c and SYS_Bar_Ao2c and,
' for elevation bars, SYS_Ti_Le_Mat_Dung.
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl1
    ''' <summary>
    ''' Closed stirrup around the box with corner (X, Y), width B and height H. Corner arcs of
    ''' radius Da are centred at X - Dc + Da and the matching points on the other sides, so the
    ''' straight sides lie Dc outside the box. The points run clockwise from the bottom of the
    ''' lower-left arc, and the last point repeats the first to close the shape.
    ''' </summary>
    Public Sub Draw_Stirrup_Rectangule(ByVal X As Double, ByVal Y As Double, ByVal B As Double, ByVal H As Double)
        Dim Da As Double = SYS_Bar_Ao1c
        Dim Dc As Double = SYS_Bar_Ao2c
        Dim X1 As Double
        Dim Y1 As Double
        Dim SP_arr_temp As New ArrayList

        Dim Xc As Double = X - Dc + Da
        Dim Yc As Double = Y - Dc + Da

        X1 = Xc - 0 * Da : Y1 = Yc - 1 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Da : Y1 = Yc - 0.866 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Da : Y1 = Yc - 0.5 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 1 * Da : Y1 = Yc - 0 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))

        Xc = X - Dc + Da : Yc = Y + H + Dc - Da
        X1 = Xc - 1 * Da : Y1 = Yc + 0 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Da : Y1 = Yc + 0.5 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Da : Y1 = Yc + 0.866 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0 * Da : Y1 = Yc + 1 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))


        Xc = X + B + Dc - Da : Yc = Y + H + Dc - Da
        X1 = Xc + 0 * Da : Y1 = Yc + 1 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Da : Y1 = Yc + 0.866 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Da : Y1 = Yc + 0.5 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 1 * Da : Y1 = Yc + 0 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))

        Xc = X + B + Dc - Da : Yc = Y - Dc + Da
        X1 = Xc + 1 * Da : Y1 = Yc - 0 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Da : Y1 = Yc - 0.5 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Da : Y1 = Yc - 0.866 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0 * Da : Y1 = Yc - 1 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))

        Xc = X - Dc + Da : Yc = Y - Dc + Da
        X1 = Xc - 0 * Da : Y1 = Yc - 1 * Da : SP_arr_temp.Add(New Point2d(X1, Y1))

        Add_PLinec(SP_arr_temp, "LA.TD")
    End Sub
    ''' <summary>
    ''' Horizontal tie between bar centres (X, Y) and (X + B, Y). It starts Dc right of the left bar
    ''' on the upper line, loops round the left bar with radius Dc, and runs along the lower line.
    ''' It then loops round the right bar and ends Dc back along the upper line. The polyline is
    ''' left open, on LA.TC.
    ''' </summary>
    Public Sub Draw_Stirrup_CX(ByVal X As Double, ByVal Y As Double, ByVal B As Double)
        Dim Da As Double = SYS_Bar_Ao1c
        Dim Dc As Double = SYS_Bar_Ao2c
        Dim X1 As Double
        Dim Y1 As Double
        Dim SP_arr_temp As New ArrayList

        Dim Xc As Double = X
        Dim Yc As Double = Y

        X1 = Xc + 1 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Dc : Y1 = Yc + 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Dc : Y1 = Yc + 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 1 * Dc : Y1 = Yc + 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Dc : Y1 = Yc - 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Dc : Y1 = Yc - 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0 * Dc : Y1 = Yc - 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))

        Xc = X + B : Yc = Y
        X1 = Xc + 0 * Dc : Y1 = Yc - 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Dc : Y1 = Yc - 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Dc : Y1 = Yc - 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 1 * Dc : Y1 = Yc - 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Dc : Y1 = Yc + 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Dc : Y1 = Yc + 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))

        X1 = Xc - 1 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        Add_PLinec(SP_arr_temp, "LA.TC")
    End Sub
    ''' <summary>
    ''' Vertical tie between (X, Y) and (X, Y + H). It starts Dc up the left line, loops under the
    ''' lower bar, and rises on the right line. It then loops over the upper bar and ends Dc down
    ''' the left line.
    ''' </summary>
    Public Sub Draw_Stirrup_CY(ByVal X As Double, ByVal Y As Double, ByVal H As Double)
        Dim Dc As Double = SYS_Bar_Ao2c
        Dim X1 As Double
        Dim Y1 As Double
        Dim SP_arr_temp As New ArrayList

        Dim Xc As Double = X
        Dim Yc As Double = Y

        X1 = Xc - 1 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 1 * Dc : Y1 = Yc - 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Dc : Y1 = Yc - 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Dc : Y1 = Yc - 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0 * Dc : Y1 = Yc - 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Dc : Y1 = Yc - 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Dc : Y1 = Yc - 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 1 * Dc : Y1 = Yc - 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))

        Xc = X : Yc = Y + H
        X1 = Xc + 1 * Dc : Y1 = Yc + 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.866 * Dc : Y1 = Yc + 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0.5 * Dc : Y1 = Yc + 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc + 0 * Dc : Y1 = Yc + 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.5 * Dc : Y1 = Yc + 0.866 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 0.866 * Dc : Y1 = Yc + 0.5 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 1 * Dc : Y1 = Yc + 0 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        X1 = Xc - 1 * Dc : Y1 = Yc - 1 * Dc : SP_arr_temp.Add(New Point2d(X1, Y1))
        Add_PLinec(SP_arr_temp, "LA.TC")
    End Sub
    ''' <summary>
    ''' Bar line in the elevation of a story that has another group above. It rises from the base,
    ''' or from 30 diameters up for group 2 so the laps are staggered. At the lap height (30
    ''' diameters, or 60 for group 2) it joggles 25 to the right over 75 of height, then continues
    ''' to the top plus a lap of a times Fi2. Diameter multiples are scaled by 25 /
    ''' SYS_Ti_Le_Mat_Dung, so diameter 20 and ratio 50 give 300 for 30 diameters.
    ''' </summary>
    Public Sub Draw_Thep_Mat_Dung_Tang_Dien_Hinh(ByVal X As Decimal, ByVal Y_bot As Decimal, ByVal Y_top As Decimal, ByVal n1 As Integer, ByVal Fi1 As Integer, ByVal Fi2 As Integer, ByVal Nhom As Integer)
        'x1:ben trai, y1,y', y'' : ben duoi
        'x2, y2, y2': giua
        Dim a As Integer = 30
        If Nhom = 2 Then a = 60
        Dim y1 As Decimal = Y_bot + (a * Fi1 * 25) / SYS_Ti_Le_Mat_Dung
        Dim y2 As Decimal = Y_top + (a * Fi2 * 25) / SYS_Ti_Le_Mat_Dung

        Dim Y1_ As Decimal = y1 - 12.5
        Dim Y1__ As Decimal = y1 + 10
        Dim Y1___ As Decimal = y1 + 40
        Dim Y2_ As Decimal = y1 + 62.5
        Dim x1 As Decimal = X - 5
        Dim x2 As Decimal = X - 20
        Dim X0 As Decimal = X - 25
        Dim y0 As Decimal = Y_bot
        If Nhom = 2 Then
            y0 = y0 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung
        End If
        'Dan thep
        Dim SP_arr As New ArrayList
        SP_arr.Add(New Point2d(X0, y0))
        SP_arr.Add(New Point2d(X0, Y1_))
        SP_arr.Add(New Point2d(x2, Y1__))
        SP_arr.Add(New Point2d(x1, Y1___))
        SP_arr.Add(New Point2d(X, Y2_))
        SP_arr.Add(New Point2d(X, y2))
        Add_PLinec(SP_arr, "LA.TC")
        'Ghi chu
        Dim y0_ As Decimal = (Y_bot + Y_top) / 2
        ' The note sits at mid-height; for group 2 it is raised 175 and placed 150 further left,
        ' so the two notes do not overlap. It reads the count, the diameter sign and Fi1.
        If Nhom = 2 Then
            y0_ += 175
        End If
        Dim x0_ As Decimal = X - 350
        If Nhom = 2 Then
            x0_ = X - 500
        End If
        Add_SoThepc(x0_, y0_, Nhom)
        Add_Linec(x0_ + 62.5, y0_, X, y0_, "LA.KHAC") 'Duong Day thep
        Add_Stickc(X, y0_) 'Tich thep
        Add_Text_L_SMTextc(x0_ + 62.5 + 20, y0_ + 20, n1 & "%%c" & Fi1)
    End Sub
    ''' <summary>
    ''' Bar line for the top story. It has the same start and joggle as
    ''' Draw_Thep_Mat_Dung_Tang_Dien_Hinh, but stops 30 below the top and turns 100 to the right
    ''' instead of lapping upward.
    ''' </summary>
    Public Sub Draw_Thep_Mat_Dung_Tang_Tren_Cung(ByVal X As Decimal, ByVal Y_bot As Decimal, ByVal Y_top As Decimal, ByVal n1 As Integer, ByVal Fi1 As Integer, ByVal Nhom As Integer)
        'x1:ben trai, y1,y', y'' : ben duoi
        'x2, y2, y2': giua
        Dim a As Integer = 30
        If Nhom = 2 Then a = 60
        Dim y1 As Decimal = Y_bot + (a * Fi1 * 25) / SYS_Ti_Le_Mat_Dung
        Dim y2 As Decimal = Y_top - 30

        Dim Y1_ As Decimal = y1 - 12.5
        Dim Y1__ As Decimal = y1 + 10
        Dim Y1___ As Decimal = y1 + 40
        Dim Y2_ As Decimal = y1 + 62.5
        Dim x1 As Decimal = X - 5
        Dim x2 As Decimal = X - 20
        Dim X0 As Decimal = X - 25
        Dim y0 As Decimal = Y_bot
        If Nhom = 2 Then
            y0 = y0 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung
        End If
        'Dan thep
        Dim SP_arr As New ArrayList
        SP_arr.Add(New Point2d(X0, y0))
        SP_arr.Add(New Point2d(X0, Y1_))
        SP_arr.Add(New Point2d(x2, Y1__))
        SP_arr.Add(New Point2d(x1, Y1___))
        SP_arr.Add(New Point2d(X, Y2_))
        SP_arr.Add(New Point2d(X, y2))
        SP_arr.Add(New Point2d(X + 100, y2))
        Add_PLinec(SP_arr, "LA.TC")

        'Ghi chu
        Dim y0_ As Decimal = (Y_bot + Y_top) / 2
        If Nhom = 2 Then
            y0_ += 175
        End If
        Dim x0_ As Decimal = X - 350
        If Nhom = 2 Then
            x0_ = X - 500
        End If
        Add_SoThepc(x0_, y0_, Nhom)
        Add_Linec(x0_ + 62.5, y0_, X, y0_, "LA.KHAC") 'Duong Day thep
        Add_Stickc(X, y0_) 'Tich thep
        Add_Text_L_SMTextc(x0_ + 62.5 + 20, y0_ + 20, n1 & "%%c" & Fi1)
    End Sub
End Module
