' Draws slab reinforcing bars on a plan and labels them. The geometry methods take the bar ends
' PT1 and PT2 and a spread line PT3–PT4, and read diameter, spacing and axis choice from
' SYS_Work_Log. They then align or extend the bar, sometimes dimension its extensions, and pass
' the bar line and spread line to InsertSteel with a diameter/spacing label. The _Ex methods take
' every value as an argument and draw a polyline carrying a packed code string, a diameter label,
' a "?" number text and a circle, all tagged with the same tCODE. Bottom bars go on the bottom
' steel layer and top bars on the top layer, with their end legs turned to opposite sides.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Partial Module mdlVeSan
    ''SLAB START

#Region "Draw VTS, TS, Dam Doc"

#Region "VTS , TS"

    ''' <summary>
    ''' Draws a straight bar from PT1 to PT2, extended past PT1 by Bar_Len_1 and past PT2 by
    ''' Bar_Len_2, and dimensions both extensions. Example: PT1=(0,0), PT2=(5000,0), Bar_Len_1=300,
    ''' Bar_Len_2=500 gives a bar from (-300,0) to (5500,0) and L1=5800.
    ''' </summary>
    Public Sub DRAW_Thep_Duoi_Thang_Loai_3(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, _
    ByVal Bar_Len_1#, ByVal Bar_Len_2#)
        ' Diameter and spacing come from the shared work log, so SYS_Work_Log must be filled
        ' before this is called.
        Dim Fi% = SYS_Work_Log.B_FI
        Dim tA% = SYS_Work_Log.C_A
        ''------------------
        Dim tCODE$ = CREATE_NEW_OBJECT_CODE()
        Dim D3D4# = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        ' Bar count over the spread is length divided by spacing plus one, rounded to the nearest
        ' integer on assignment to Integer (VB rounds halves to even). A spacing of zero makes the
        ' quotient infinite, and the conversion throws.
        Dim qty% = (D3D4 / tA) + 1

        ' Puts PT2 on the horizontal through PT1 when G_PHUONG is 1, or on the vertical when it is
        ' 2, with Z set to 0. The angle and extensions below then follow the axis even if the pick
        ' was slightly off. Any other value leaves PT2 as picked.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, 0)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, 0)

        ' Full bar length, PT1–PT2 plus both extensions, rounded to an integer.
        Dim L1% = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) + Bar_Len_1 + Bar_Len_2
        '----------
        Dim Alpha# = Goc_Doan_Thang_by_Point(PT1, PT2)
        ' The start is moved back from PT1 along the bar direction by Bar_Len_1, and the end
        ' forward from PT2 by Bar_Len_2.
        Dim x1# = PT1.X - (Bar_Len_1 * Cos(Alpha))
        Dim y1# = PT1.Y - (Bar_Len_1 * Sin(Alpha))
        ''-----
        Dim x2# = PT2.X + (Bar_Len_2 * Cos(Alpha))
        Dim y2# = PT2.Y + (Bar_Len_2 * Sin(Alpha))
        ''----------
        Dim xo# = PT2.X + (Bar_Len_2 * Cos(Alpha)) / 2 : Dim yo# = PT2.Y + (Bar_Len_2 * Sin(Alpha)) / 2
        ''-----
        If Bar_Len_1 > Bar_Len_2 Then xo = PT1.X - (Bar_Len_1 * Cos(Alpha)) / 2 : yo = PT1.Y - (Bar_Len_1 * Sin(Alpha)) / 2
        ' (xo, yo) is the midpoint of the longer extension, and a tie keeps the PT2 side; in the
        ' example it is (5250,0). Alpha_Quay is the bar angle normalized by
        ' Xoay_Goc_Ve_Chuan_Quy_Uoc and here only picks the perpendicular side for the dimensions.
        Dim Alpha_Quay# = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha)

        ' The PT2 extension is dimensioned from points 3 drawing-scale units off the bar on the
        ' +90° side, with the third point 6 units off setting where the dimension line lies. With
        ' angle 0 and scale 1 in the example, it runs from (5000,3) to (5500,3) through (5000,6).
        Dim xa# = PT2.X + (3 * SYS_Draw_Scale_SAN_SAN) * Cos(Alpha_Quay + PI / 2)
        Dim ya# = PT2.Y + (3 * SYS_Draw_Scale_SAN_SAN) * Sin(Alpha_Quay + PI / 2)
        Dim xb# = xa + (Bar_Len_2 * Cos(Alpha))
        Dim yb# = ya + (Bar_Len_2 * Sin(Alpha))
        Dim xc# = PT2.X + (6 * SYS_Draw_Scale_SAN_SAN) * Cos(Alpha_Quay + PI / 2)
        Dim yc# = PT2.Y + (6 * SYS_Draw_Scale_SAN_SAN) * Sin(Alpha_Quay + PI / 2)
        Add_Dim_XY(xa, ya, xb, yb, xc, yc)

        ''
        xa = PT1.X + (3 * SYS_Draw_Scale_SAN_SAN) * Cos(Alpha_Quay + PI / 2)
        ' Mirrors the dimension above at PT1, measuring Bar_Len_1 backward along the bar.
        ya = PT1.Y + (3 * SYS_Draw_Scale_SAN_SAN) * Sin(Alpha_Quay + PI / 2)
        xb = xa - (Bar_Len_1 * Cos(Alpha))
        yb = ya - (Bar_Len_1 * Sin(Alpha))
        xc = PT1.X + (6 * SYS_Draw_Scale_SAN_SAN) * Cos(Alpha_Quay + PI / 2)
        yc = PT1.Y + (6 * SYS_Draw_Scale_SAN_SAN) * Sin(Alpha_Quay + PI / 2)
        Add_Dim_XY(xa, ya, xb, yb, xc, yc)
        ''
        Dim Line1 As New Line(New Point3d(x1#, y1#, 0), New Point3d(x2#, y2#, 0))
        ' PT3–PT4 is handed to InsertSteel as the line the bar set is spread over.
        Dim Line2 As New Line(PT3, PT4)
        ' The first label is diameter, SYS_A_Symbol and spacing. The second is E_L1 and F_L3 from
        ' the work log, each formatted to at most two decimals and joined by "|", so the L1
        ' computed above does not reach it.
        Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(Line1, "", Fi & SYS_A_Symbol & tA, SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), Line2, "THEP-LOAI 2", False, 0, "*")
    End Sub

    ''' <summary>
    ''' Draws a straight bar as a tagged two-vertex polyline with its labels, taking every value
    ''' from the arguments instead of the work log.
    ''' </summary>
    Public Sub DRAW_Thep_Duoi_Thang_Ex(ByVal X1#, ByVal Y1#, ByVal X2#, ByVal Y2#, _
                                       ByVal Xo#, ByVal Yo#, _
                                       ByVal Fi%, ByVal tA%, ByVal Quantity%, ByVal L1#, ByVal tCODE$, ByVal Type_ID%)

        ' Packs code, diameter, spacing, count and length behind the separators ! @ # $, e.g.
        ' "A1", 10, 200, 26, 5800 give "A1!10@200#26$5800". Field order and symbols must stay
        ' fixed for anything that splits the string back.
        Dim XDATA_REBAR_CODE$ = tCODE & "!" & Fi & "@" & tA & "#" & Quantity & "$" & L1
        Dim Alpha_Quay_norm# = 0

        ' ''THEP z
        Alpha_Quay_norm = Atan2((Y2 - Y1), (X2 - X1))
        ' The angle comes from the given ends and is normalized; the texts use it for their
        ' rotation and for their perpendicular offsets.
        Alpha_Quay_norm = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha_Quay_norm)

        Dim pArray As New ArrayList
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2))
        ' The polyline goes on the bottom-steel layer carrying the code string and Type_ID.
        Add_PLine_SAN_with_XData(pArray, SYS_L_VTS_STEEL_BOTTOM, XDATA_REBAR_CODE, Type_ID)
        '---------------------
        ''THEP z   
        Add_Text_THEP_with_XData(Xo + (SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm + PI / 2)), Yo + (SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm + PI / 2)), "%%C" & Fi & SYS_A_Symbol & tA, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)

        ' The diameter label above (%%C is AutoCAD's diameter sign) sits one scale unit to the
        ' +90° side of (Xo, Yo). The "?" number text and its circle share a point one text height
        ' to the −90° side, so the number lands across the bar from the label. All three carry
        ' tCODE.
        Add_Text_SOTHEP_with_XData(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), "?", SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)
        Add_Circle_SOTHEP_with_XDATA(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, tCODE)
        '--------------------------
    End Sub
#End Region

#Region "Dam Doc"
    ''' <summary>
    ''' Draws a bar between PT1 and PT2 with PT3–PT4 as its spread, and returns the ObjectId that
    ''' InsertSteel gives back. stname is passed through unchanged.
    ''' </summary>
    Public Function DRAW_Thep_Duoi_Mu(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, Optional ByVal stname$ = "*") As ObjectId
        Dim Fi% = SYS_Work_Log.B_FI
        Dim tA% = SYS_Work_Log.C_A
        ''------------------
        Dim tCODE$ = CREATE_NEW_OBJECT_CODE()
        Dim D3D4# = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        Dim qty% = (D3D4 / tA) + 1
        Dim L1% = SYS_Work_Log.E_L1
        ' L2 is the PT1–PT2 distance less the cover SYS_SLAB_Ao at each end; L1 and L3 copy the
        ' work log.
        Dim L2% = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - (2 * SYS_SLAB_Ao)
        Dim L3% = SYS_Work_Log.F_L3
        Dim Alpha# = Goc_Doan_Thang_by_Point(PT1, PT2)
        ' An angle in the left half, at or past +90° or below −90°, swaps the ends and recomputes
        ' the angle so the bar is laid out from its left end. With an atan-style angle, a bar
        ' pointing straight up is turned to run down, while one pointing straight down is kept.
        If Alpha >= PI / 2 Or Alpha < -(PI / 2) Then
            Trao_Doi_Gia_Tri_SAN(PT1, PT2)
            Alpha = Goc_Doan_Thang_by_Point(PT1, PT2)
        End If
        '----
        Dim x1# = PT1.X + (SYS_Draw_Scale_SAN_SAN * Cos(Alpha))
        ' Both ends are pulled in one drawing-scale unit along the bar, and (xo, yo) is their
        ' midpoint.
        Dim y1# = PT1.Y + (SYS_Draw_Scale_SAN_SAN * Sin(Alpha))
        Dim x2# = PT2.X - (SYS_Draw_Scale_SAN_SAN * Cos(Alpha))
        Dim y2# = PT2.Y - (SYS_Draw_Scale_SAN_SAN * Sin(Alpha))
        Dim xo# = (x1 / 2) + (x2 / 2)
        Dim yo# = (y1 / 2) + (y2 / 2)
        ' Axis 1 fixes y at PT1.Y, counts bars across the Y extent of the spread and measures L2
        ' along X. Axis 2 fixes x at PT1.X, orders the ends by Y and counts across the X extent.
        ' Other values keep the diagonal results. Example: axis 1, PT1=(0,0), PT2=(4000,20), Ao=25
        ' gives L2=3950.
        Select Case SYS_Work_Log.G_PHUONG
            Case 1  ''Phuong X
                x1 = PT1.X + SYS_Draw_Scale_SAN_SAN : x2 = PT2.X - SYS_Draw_Scale_SAN_SAN
                xo = (x1 / 2) + (x2 / 2)
                y1 = PT1.Y : y2 = y1 : yo = y1
                qty = Math.Abs(PT3.Y - PT4.Y) / tA + 1
                L2 = Math.Abs(PT2.X - PT1.X) - (2 * SYS_SLAB_Ao)
            Case 2 ''Phuong Y
                x1 = PT1.X : x2 = x1 : xo = x1
                y1 = Math.Min(PT1.Y, PT2.Y) + SYS_Draw_Scale_SAN_SAN : y2 = Math.Max(PT1.Y, PT2.Y) - SYS_Draw_Scale_SAN_SAN
                qty = Math.Abs(PT3.X - PT4.X) / tA + 1
                L2 = Math.Abs(PT1.Y - PT2.Y) - (2 * SYS_SLAB_Ao)
        End Select
        ' PT2 is aligned to the axis only after the swap, keeping PT1's Z, so Line1 below follows
        ' the chosen axis.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, PT1.Z)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, PT1.Z)
        ' Both ends are placed with D_Lop_norlazo_ve after any swap, so the swap decides which end
        ' each Polar call measures from.
        Dim Line1 As New Line(mdl_ve.Polar(PT1, PT2, SYS_Config_SAN.D_Lop_norlazo_ve), mdl_ve.Polar(PT2, PT1, SYS_Config_SAN.D_Lop_norlazo_ve))
        Dim Line2 As New Line(PT3, PT4)

        ' Returns InsertSteel's ObjectId, with the same labels as the other methods and the
        ' caller's stname.
        Return Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(Line1, "", Fi & SYS_A_Symbol & tA, SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), Line2, "THEP-LOAI 2", False, 0, stname)
        '--------------------------
    End Function
    ''' <summary>
    ''' Same as the straight XData bar, but the polyline carries a leg at each end and the code
    ''' string holds three lengths.
    ''' </summary>
    Public Sub DRAW_Thep_Duoi_Mu_Ex(ByVal X1#, ByVal Y1#, ByVal X2#, ByVal Y2#, _
                                    ByVal Xo#, ByVal Yo#, _
                                    ByVal Fi%, ByVal tA%, ByVal Quantity%, ByVal L1#, ByVal L2#, ByVal L3#, ByVal tCODE$, ByVal Type_ID%)

        ' Adds L2 and L3 after % and ^, e.g. "A1!10@200#26$300%3950^300".
        Dim X_Pline_XDATA$ = tCODE & "!" & Fi & "@" & tA & "#" & Quantity & "$" & L1 & "%" & L2 & "^" & L3
        Dim Alpha_Quay_norm# = 0
        ' ''THEP z
        Alpha_Quay_norm = Atan2((Y2 - Y1), (X2 - X1))
        Alpha_Quay_norm = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha_Quay_norm)

        ' Leg length is SYS_SLAB_Bar_Leg multiplied by the drawing scale.
        Dim PT_L1 As Double = SYS_SLAB_Bar_Leg * SYS_Draw_Scale_SAN_SAN
        Dim pArray As New ArrayList
        ' The polyline runs leg tip, X1, X2, leg tip, with both legs on the +90° side of the
        ' normalized angle so they turn the same way. The top-bar version turns them to the −90°
        ' side.
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1 + (PT_L1 * Cos(Alpha_Quay_norm + PI / 2)), Y1 + (PT_L1 * Sin(Alpha_Quay_norm + PI / 2))))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2 + (PT_L1 * Cos(Alpha_Quay_norm + PI / 2)), Y2 + (PT_L1 * Sin(Alpha_Quay_norm + PI / 2))))
        ' Placed on the bottom-steel layer.
        Add_PLine_SAN_with_XData(pArray, SYS_L_VTS_STEEL_BOTTOM, X_Pline_XDATA, Type_ID)

        ''TEXT NUMBER ABOVE SECTION - Chi chen text xuong duoi LINE (theo huong Truc Y)
        Add_Text_THEP_with_XData(Xo + (SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm + PI / 2)), Yo + (SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm + PI / 2)), "%%C" & Fi & SYS_A_Symbol & tA, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)
        Add_Text_SOTHEP_with_XData(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), "?", SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)
        Add_Circle_SOTHEP_with_XDATA(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, tCODE)
    End Sub
#End Region

#Region "Tren Mu"

#Region "Loai 1"
    ''' <summary>
    ''' Follows DRAW_Thep_Duoi_Mu, but Line1 is built from the inset ends computed here at Z 0, so
    ''' the axis choice below directly shapes the drawn bar. PT2 is not aligned to the axis
    ''' afterwards.
    ''' </summary>
    Public Function DRAW_Thep_Tren_Mu_Loai_1(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, Optional ByVal stname$ = "*") As ObjectId
        Dim Fi% = SYS_Work_Log.B_FI
        Dim tA% = SYS_Work_Log.C_A
        ''------------------
        Dim tCODE$ = CREATE_NEW_OBJECT_CODE()
        Dim D3D4# = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        Dim qty% = (D3D4 / tA) + 1
        Dim L1% = SYS_Work_Log.E_L1
        Dim L2% = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - (2 * SYS_SLAB_Ao)
        Dim L3% = SYS_Work_Log.F_L3
        Dim Alpha# = Goc_Doan_Thang_by_Point(PT1, PT2)
        ' Left-pointing bars are reversed as in DRAW_Thep_Duoi_Mu.
        If Alpha >= PI / 2 Or Alpha < -(PI / 2) Then
            Trao_Doi_Gia_Tri_SAN(PT1, PT2)
            Alpha = Goc_Doan_Thang_by_Point(PT1, PT2)
        End If
        '----
        Dim x1# = PT1.X + (SYS_Draw_Scale_SAN_SAN * Cos(Alpha))
        Dim y1# = PT1.Y + (SYS_Draw_Scale_SAN_SAN * Sin(Alpha))
        Dim x2# = PT2.X - (SYS_Draw_Scale_SAN_SAN * Cos(Alpha))
        Dim y2# = PT2.Y - (SYS_Draw_Scale_SAN_SAN * Sin(Alpha))
        Dim xo# = (x1 / 2) + (x2 / 2)
        Dim yo# = (y1 / 2) + (y2 / 2)
        ' These values become Line1's ends. Example: axis 2, PT1=(100,0), PT2=(120,3000), scale 10
        ' gives a bar from (100,10) to (100,2990).
        Select Case SYS_Work_Log.G_PHUONG
            Case 1  ''Phuong X
                x1 = PT1.X + SYS_Draw_Scale_SAN_SAN : x2 = PT2.X - SYS_Draw_Scale_SAN_SAN
                xo = (x1 / 2) + (x2 / 2)
                y1 = PT1.Y : y2 = y1 : yo = y1
                qty = Math.Abs(PT3.Y - PT4.Y) / tA + 1
                L2 = Math.Abs(PT2.X - PT1.X) - (2 * SYS_SLAB_Ao)
            Case 2 ''Phuong Y
                x1 = PT1.X : x2 = x1 : xo = x1
                y1 = Math.Min(PT1.Y, PT2.Y) + SYS_Draw_Scale_SAN_SAN : y2 = Math.Max(PT1.Y, PT2.Y) - SYS_Draw_Scale_SAN_SAN
                qty = Math.Abs(PT3.X - PT4.X) / tA + 1
                L2 = Math.Abs(PT1.Y - PT2.Y) - (2 * SYS_SLAB_Ao)
        End Select
        Dim Line1 As New Line(New Point3d(x1#, y1#, 0), New Point3d(x2#, y2#, 0))
        Dim Line2 As New Line(PT3, PT4)

        ' Returns InsertSteel's ObjectId with the same work-log labels.
        Return Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(Line1, "", Fi & SYS_A_Symbol & tA, SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), Line2, "THEP-LOAI 2", False, 0, stname)
        '--------------------------
    End Function
#End Region

#Region "Loai 2"
    ''' <summary>
    ''' Draws a bar that starts Ao inside PT1 and runs past PT2 by Bar_Len, with one dimension on
    ''' that extension.
    ''' </summary>
    Public Sub DRAW_Thep_Tren_Mu_Loai_2(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, ByVal Bar_Len#)
        Dim Fi% = SYS_Work_Log.B_FI
        Dim tA% = SYS_Work_Log.C_A
        ''------------------
        Dim tCODE$ = CREATE_NEW_OBJECT_CODE()
        Dim D3D4# = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        Dim qty% = (D3D4 / tA) + 1
        ''------------------
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, 0)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, 0)

        ' L2 trims the cover at PT1 only and adds the extension at PT2. Example: PT1=(0,0),
        ' PT2=(3000,0), Ao=20, Bar_Len=600 gives 3580, matching the line drawn from (20,0) to
        ' (3600,0).
        Dim L1% = SYS_Work_Log.E_L1
        ''BAR LENGTH LOAI 2 
        Dim L2% = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - SYS_SLAB_Ao + Bar_Len
        Dim L3% = SYS_Work_Log.F_L3
        '----------
        Dim Alpha# = Goc_Doan_Thang_by_Point(PT1, PT2)
        ' The start is inset by Ao along the bar and the end extended by Bar_Len.
        Dim x1# = PT1.X + (SYS_SLAB_Ao * Cos(Alpha))
        Dim y1# = PT1.Y + (SYS_SLAB_Ao * Sin(Alpha))
        Dim x2# = PT2.X + (Bar_Len * Cos(Alpha))
        Dim y2# = PT2.Y + (Bar_Len * Sin(Alpha))
        ' (xo, yo) is the midpoint of the extension beyond PT2.
        Dim xo# = PT2.X + (Bar_Len * Cos(Alpha)) / 2
        Dim yo# = PT2.Y + (Bar_Len * Sin(Alpha)) / 2
        ''---------------------
        Dim Alpha_Quay# = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha)
        ' Offsets here use SYS_Config_SAN.A_TextHeight instead of the drawing scale: one height
        ' for the measured points, two for the dimension line.
        Dim xa# = PT2.X + (1 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        Dim ya# = PT2.Y + (1 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        Dim xb# = xa + (Bar_Len * Cos(Alpha))
        Dim yb# = ya + (Bar_Len * Sin(Alpha))
        Dim xc# = PT2.X + (2 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        Dim yc# = PT2.Y + (2 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        Add_Dim_XY(xa, ya, xb, yb, xc, yc)
        Dim Line1 As New Line(New Point3d(x1#, y1#, 0), New Point3d(x2#, y2#, 0))
        Dim Line2 As New Line(PT3, PT4)

        ' Inserted with the same label pair taken from the work log.
        Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(Line1, "", Fi & SYS_A_Symbol & tA, SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), Line2, "THEP-LOAI 2", False, 0, "*")
        '-----------------
    End Sub
#End Region

#Region "Loai 3"
    ''' <summary>
    ''' Extends the bar past both ends and dimensions both extensions, like the bottom type 3 bar
    ''' but offset by text height.
    ''' </summary>
    Public Sub DRAW_Thep_Tren_Mu_Loai_3(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, ByVal Bar_Len_1#, ByVal Bar_Len_2#)
        Dim Fi% = SYS_Work_Log.B_FI
        Dim tA% = SYS_Work_Log.C_A
        ''------------------
        Dim tCODE$ = CREATE_NEW_OBJECT_CODE()
        Dim D3D4# = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        Dim qty% = (D3D4 / tA) + 1

        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, 0)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, 0)

        Dim L1% = SYS_Work_Log.E_L1
        ' Example: ends 4000 apart with extensions 300 and 500 give L2=4800.
        Dim L2% = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) + Bar_Len_1 + Bar_Len_2
        Dim L3% = SYS_Work_Log.F_L3
        '----------
        Dim Alpha# = Goc_Doan_Thang_by_Point(PT1, PT2)
        Dim x1# = PT1.X - (Bar_Len_1 * Cos(Alpha))
        Dim y1# = PT1.Y - (Bar_Len_1 * Sin(Alpha))
        ''-----
        Dim x2# = PT2.X + (Bar_Len_2 * Cos(Alpha))
        Dim y2# = PT2.Y + (Bar_Len_2 * Sin(Alpha))
        ''----------
        Dim xo# = PT2.X + (Bar_Len_2 * Cos(Alpha)) / 2
        ' (xo, yo) is the midpoint of the PT2 extension, moved below to the PT1 extension when
        ' Bar_Len_1 is the longer one.
        Dim yo# = PT2.Y + (Bar_Len_2 * Sin(Alpha)) / 2
        ''-----
        If (Bar_Len_1 > Bar_Len_2) Then xo = PT1.X - (Bar_Len_1 * Cos(Alpha)) / 2 : yo = PT1.Y - (Bar_Len_1 * Sin(Alpha)) / 2
        ''---------------------
        Dim Alpha_Quay# = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha)

        ' The PT2 extension is dimensioned one text height off the bar, with the dimension line
        ' two heights off.
        Dim xa# = PT2.X + (1 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        Dim ya# = PT2.Y + (1 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        Dim xb# = xa + (Bar_Len_2 * Cos(Alpha))
        Dim yb# = ya + (Bar_Len_2 * Sin(Alpha))
        Dim xc# = PT2.X + (2 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        Dim yc# = PT2.Y + (2 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        Add_Dim_XY(xa, ya, xb, yb, xc, yc)

        ''
        xa = PT1.X + (1 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        ' The matching dimension at PT1 measures Bar_Len_1 backward along the bar.
        ya = PT1.Y + (1 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        xb = xa - (Bar_Len_1 * Cos(Alpha))
        yb = ya - (Bar_Len_1 * Sin(Alpha))
        xc = PT1.X + (2 * SYS_Config_SAN.A_TextHeight) * Cos(Alpha_Quay + PI / 2)
        yc = PT1.Y + (2 * SYS_Config_SAN.A_TextHeight) * Sin(Alpha_Quay + PI / 2)
        Add_Dim_XY(xa, ya, xb, yb, xc, yc)
        ''
        Dim Line1 As New Line(New Point3d(x1#, y1#, 0), New Point3d(x2#, y2#, 0))
        Dim Line2 As New Line(PT3, PT4)
        ' The spread line PT3–PT4 and the work-log labels go to InsertSteel with stname "*".
        Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(Line1, "", Fi & SYS_A_Symbol & tA, SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), Line2, "THEP-LOAI 2", False, 0, "*")
    End Sub
#End Region

#Region "Tren Mu - XDATA"

    ''' <summary>
    ''' Draws a bar with end legs as a polyline on the top-steel layer, plus tagged labels.
    ''' </summary>
    Public Sub DRAW_Thep_Tren_Mu_Ex(ByVal X1#, ByVal Y1#, ByVal X2#, ByVal Y2#, _
                                    ByVal Xo#, ByVal Yo#, _
                                    ByVal Fi%, ByVal tA%, ByVal Quantity%, ByVal L1#, ByVal L2#, ByVal L3#, ByVal tCODE$, ByVal Type_ID%)
        ''------------------------------
        Dim XDATA_REBAR_CODE$ = tCODE & "!" & Fi & "@" & tA & "#" & Quantity & "$" & L1 & "%" & L2 & "^" & L3
        Dim Alpha_Quay_norm# = 0
        ' ''THEP z
        Alpha_Quay_norm = Atan2((Y2 - Y1), (X2 - X1))
        Alpha_Quay_norm = Xoay_Goc_Ve_Chuan_Quy_Uoc(Alpha_Quay_norm)

        ' Legs are scaled like the bottom version.
        Dim PT_L1 As Double = SYS_SLAB_Bar_Leg * SYS_Draw_Scale_SAN_SAN
        Dim pArray As New ArrayList
        ' Legs turn to the −90° side, opposite to DRAW_Thep_Duoi_Mu_Ex, so for the same end points
        ' top and bottom legs point opposite ways.
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1 + (PT_L1 * Cos(Alpha_Quay_norm - PI / 2)), Y1 + (PT_L1 * Sin(Alpha_Quay_norm - PI / 2))))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2))
        pArray.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2 + (PT_L1 * Cos(Alpha_Quay_norm - PI / 2)), Y2 + (PT_L1 * Sin(Alpha_Quay_norm - PI / 2))))
        ' Placed on the top-steel layer with the packed code string and Type_ID.
        Add_PLine_SAN_with_XData(pArray, SYS_L_VTS_STEEL_TOP, XDATA_REBAR_CODE, Type_ID)

        ' Labels are placed exactly as in the other XData methods: diameter on the +90° side,
        ' number and circle on the −90° side.
        Add_Text_THEP_with_XData(Xo + (SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm + PI / 2)), Yo + (SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm + PI / 2)), "%%C" & Fi & SYS_A_Symbol & tA, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)

        Add_Text_SOTHEP_with_XData(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), "?", SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Alpha_Quay_norm, tCODE)
        Add_Circle_SOTHEP_with_XDATA(Xo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Cos(Alpha_Quay_norm - (PI / 2))), Yo + (SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Sin(Alpha_Quay_norm - (PI / 2))), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, tCODE)
    End Sub

#End Region
#End Region
#End Region
End Module
