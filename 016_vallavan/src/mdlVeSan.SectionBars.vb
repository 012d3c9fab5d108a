' Draws a multi-span slab cross-section through the module's Add_*_SAN helpers. It draws support
' outlines with their dimensions, then the bottom and top bars inside each span, then the bar
' parts that cross or end at each support. Supports run from 0 to Data_Section_Span_Num and spans
' from 1 to Data_Section_Span_Num, so span i lies between supports i-1 and i, and support i sits
' between spans i and i+1. Each routine adds the X and Y of its insertion point to section-local
' coordinates, so calling all of them with one point keeps the pieces aligned. A span's bottom bar
' line sits Ao1 above the slab soffit, plus Ao2 unless the bottom type is 2, and a top bar sits
' Ao1 below the slab top, so the span and support routines meet at the same heights.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Module mdlVeSan

    ''' <summary>
    ''' Draws each support as a box from the higher adjacent slab top down to SYS_Section_Ymin, with
    ''' gaps in its side walls where the slabs frame in. Unless the support is flagged
    ''' B_Kieu_Goi_Doc_Lap, its width is dimensioned above the section. The routine ends with a
    ''' thickness dimension and an elevation mark at the right end of the last span.
    ''' </summary>
    Public Sub Draw_Section_SAN_Support_Ex(ByVal InsPoint As Point3d)
        ' Ve Goi tua San
        Dim BasePoint_X, BasePoint_Y As Decimal
        BasePoint_X = InsPoint.X
        BasePoint_Y = InsPoint.Y

        Dim toaX1, toaX2 As Decimal
        Dim ToaY1L, ToaY1M, ToaY1R As Decimal
        Dim TOAY2L As Decimal

        Dim NhoThi, LonThi As Decimal

        ' 1/ Tinh toa do cac diem de ve
        For IMDX = 0 To Data_Section_Span_Num
            ' toaX1 and toaX2 are the left and right faces of support IMDX in section coordinates,
            ' before the insertion point is added.
            toaX1 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Left(IMDX))
            toaX2 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX))

            ' ToaY1L/TOAY2L are the top and soffit of the span on the left (IMDX), NhoThi/LonThi
            ' those of the span on the right (IMDX+1), and ToaY1M is the support top. An end
            ' support has only one neighbour, so the missing side collapses onto the slab top: on
            ' support 0 the left wall then runs unbroken from the top to Ymin, and on the last
            ' support the right wall does.
            Select Case IMDX
                Case 0
                    NhoThi = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy
                    LonThi = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy - Data_Section_Span_List(IMDX + 1).A_GEO.A_Thick

                    ToaY1M = NhoThi
                    ToaY1L = ToaY1M
                    TOAY2L = ToaY1M
                Case Data_Section_Span_Num
                    ToaY1L = Data_Section_Span_List(IMDX).A_GEO.B_Dy
                    TOAY2L = Data_Section_Span_List(IMDX).A_GEO.B_Dy - Data_Section_Span_List(IMDX).A_GEO.A_Thick
                    NhoThi = ToaY1L
                    LonThi = ToaY1L

                    ToaY1M = ToaY1L
                Case Else
                    ToaY1L = Data_Section_Span_List(IMDX).A_GEO.B_Dy
                    TOAY2L = Data_Section_Span_List(IMDX).A_GEO.B_Dy - Data_Section_Span_List(IMDX).A_GEO.A_Thick
                    NhoThi = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy
                    LonThi = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy - Data_Section_Span_List(IMDX + 1).A_GEO.A_Thick

                    ' The support top follows the higher of the two slab tops. For example, a left
                    ' top of -50 and a right top of 0 give ToaY1M = 0, so the left wall is drawn
                    ' from 0 down to -50 before its slab gap.
                    ToaY1M = Math.Max(ToaY1L, NhoThi)
            End Select
            ' The box bottom is the section-wide SYS_Section_Ymin, so every support reaches the
            ' same depth.
            ToaY1R = SYS_Section_Ymin

            ' Up to here all values are section-local; from here on they are drawing coordinates.
            toaX1 = toaX1 + BasePoint_X
            toaX2 = toaX2 + BasePoint_X

            ToaY1M = ToaY1M + BasePoint_Y
            ToaY1R = ToaY1R + BasePoint_Y

            ToaY1L = ToaY1L + BasePoint_Y
            TOAY2L = TOAY2L + BasePoint_Y

            NhoThi = NhoThi + BasePoint_Y
            LonThi = LonThi + BasePoint_Y

            ' Ve Detail cac Goi tua San
            If IMDX = 0 And Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = True Then
                Add_Line_SAN(toaX2, NhoThi, toaX2, LonThi, SYS_L_VTS_BORDER)
            ElseIf IMDX = Data_Section_Span_Num And Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = True Then
                Add_Line_SAN(toaX1, ToaY1L, toaX1, TOAY2L, SYS_L_VTS_BORDER)
            Else
                ' Every other support gets a top edge, a bottom edge, and each side wall split in
                ' two around the opening between the slab top and its soffit.
                Add_Line_SAN(toaX1, ToaY1M, toaX2, ToaY1M, SYS_L_VTS_BORDER)
                Add_Line_SAN(toaX1, ToaY1R, toaX2, ToaY1R, SYS_L_VTS_BORDER)

                Add_Line_SAN(toaX1, ToaY1M, toaX1, ToaY1L, SYS_L_VTS_BORDER)
                Add_Line_SAN(toaX1, TOAY2L, toaX1, ToaY1R, SYS_L_VTS_BORDER)

                Add_Line_SAN(toaX2, ToaY1M, toaX2, NhoThi, SYS_L_VTS_BORDER)
                Add_Line_SAN(toaX2, LonThi, toaX2, ToaY1R, SYS_L_VTS_BORDER)
            End If

            ' Width dimensions sit at the fixed height Ymax + H4 above the base, so all supports
            ' share one dimension row.
            If Data_Section_Support_List(IMDX).B_Kieu_Goi_Doc_Lap = False Then
                Add_DimX_SAN(toaX1, toaX2, BasePoint_Y + SYS_Section_Ymax + SYS_Section_H4, SYS_Section_H5)
            End If
        Next
        ' Ve Dimension Chieu Cao San
        toaX1 = BasePoint_X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(Data_Section_Span_Num))
        ToaY1M = BasePoint_Y + Data_Section_Span_List(Data_Section_Span_Num).A_GEO.B_Dy
        ToaY1R = ToaY1M - Data_Section_Span_List(Data_Section_Span_Num).A_GEO.A_Thick
        ' The thickness dimension of the last span sits 50 to the right of the last support's
        ' right face. The elevation mark with C_Cao_Do_San goes 150 further out, at that span's
        ' top.
        Add_DimY_SAN(toaX1 + 50, ToaY1M, ToaY1R, 150)

        Add_CosCD_SAN(toaX1 + 50 + 150, ToaY1M, SYS_Section_Work_Log.C_Cao_Do_San)
    End Sub
    ''' <summary>
    ''' Draws the bars inside each span, between the right face of support IMDX-1 and the left face
    ''' of support IMDX. It draws the bottom bar with its row of section dots and label, then the
    ''' top bars picked by C_Bar_Top.A_Type: 2 gives both ends, 3 the left end only, 4 the right end
    ''' only, and 5 one bar along the whole span.
    ''' </summary>
    Public Sub Draw_Section_SAN_Span_Bar_Ex(ByVal InsPoint As Point3d)
        ' Ve Thep Level Dang Non
        ' Ve Bo Thep 
        Dim BasePoint_X, BasePoint_Y As Decimal
        BasePoint_X = InsPoint.X
        BasePoint_Y = InsPoint.Y
        Dim AoY1, AoY2 As Decimal
        Dim toaX1, toaX2 As Decimal
        Dim ToaY1, ToaY2, ToaY3, ToaY4 As Decimal

        Dim tt_song As Decimal
        Dim ToaBatDau As Decimal
        Dim soSNodeMoi As Integer
        AoY1 = SYS_GRAPHIC_Ao1
        AoY2 = SYS_GRAPHIC_Ao2

        For IMDX = 1 To Data_Section_Span_Num
            With Data_Section_Span_List(IMDX)
                ' 1/ Tinh Toa Do D1
                toaX1 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX - 1))
                ' toaX1..toaX2 is the range between the two supports' inner faces, and every bar
                ' of the span is laid out inside it.
                toaX2 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Left(IMDX))
                ToaY1 = .A_GEO.B_Dy
                ToaY2 = .A_GEO.B_Dy - .A_GEO.A_Thick

                ' Bottom type 2 puts the bar line (ToaY3) Ao1 above the soffit, with the dots
                ' (ToaY4) Ao2 higher. Any other type puts the dots Ao1 up and the line above them
                ' at Ao1+Ao2. Draw_Section_SAN_Support_Bar_Ex uses the same rule for bhY1/bhY2, so
                ' the lines join at the supports.
                If .B_Bar_Bottom.A_Type = 2 Then
                    ToaY3 = ToaY2 + SYS_GRAPHIC_Ao1
                    ToaY4 = ToaY3 + SYS_GRAPHIC_Ao2
                Else
                    ToaY4 = ToaY2 + SYS_GRAPHIC_Ao1
                    ToaY3 = ToaY4 + SYS_GRAPHIC_Ao2
                End If

                toaX1 = toaX1 + BasePoint_X
                toaX2 = toaX2 + BasePoint_X

                ToaY1 = ToaY1 + BasePoint_Y
                ToaY2 = ToaY2 + BasePoint_Y
                ToaY3 = ToaY3 + BasePoint_Y
                ToaY4 = ToaY4 + BasePoint_Y

                ' 2/ Ve Level Bots
                If Data_Section_Span_List(IMDX).B_Bar_Bottom.A_Type <> 1 Then
                    ' 2.1/ Ve Norlazo Ve San
                    Dim SwapX1 = toaX1
                    ' At a support flagged B_Kieu_Goi_Doc_Lap, the bottom bar stops Ao1+Ao2 short
                    ' of the support face instead of meeting it.
                    If Data_Section_Support_List(IMDX - 1).B_Kieu_Goi_Doc_Lap = True Then SwapX1 = toaX1 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    Dim SwapX2 = toaX2
                    If Data_Section_Support_List(IMDX).B_Kieu_Goi_Doc_Lap = True Then SwapX2 = toaX2 - SYS_GRAPHIC_Ao1 - SYS_GRAPHIC_Ao2
                    Add_Line_SAN(SwapX1, ToaY3, SwapX2, ToaY3, SYS_L_VTS_STEEL)

                    ' 2.2/ Ve Dong thep Bot Chinh
                    tt_song = .B_Bar_Bottom.C_SNode.C_A
                    ' The dot count is the length from Return_Section_Nhip_Thong_Thuy divided by
                    ' the spacing C_A, rounded to a whole number. C_A must be non-zero.
                    soSNodeMoi = Math.Round(Return_Section_Nhip_Thong_Thuy(IMDX) / tt_song)

                    ' The dots are centred: the length left over after (n-1) spacings is split
                    ' equally between both ends. For example, a length of 3000 and a spacing of
                    ' 200 give n = 15, with the first dot 100 from the left face and the last at
                    ' 2900.
                    ToaBatDau = BasePoint_X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX - 1)) + _
                                (Return_Section_Nhip_Thong_Thuy(IMDX) - (soSNodeMoi - 1) * tt_song) / 2


                    For imDotK = 1 To soSNodeMoi
                        Dim NewX1 As Decimal = ToaBatDau + (imDotK - 1) * tt_song
                        Add_SNode_SAN(NewX1, ToaY4)
                    Next

                    ' The label is anchored at dot index Int(n/2), counted from zero, which is the
                    ' middle dot. With n = 15 it lands at 100 + 7*200 = 1500 from the left face.
                    ToaBatDau = BasePoint_X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX - 1)) + _
                                (Return_Section_Nhip_Thong_Thuy(IMDX) - (soSNodeMoi - 1) * tt_song) / 2 + _
                                Int(soSNodeMoi / 2) * tt_song
                    Add_Chi_Thep_Bottom(ToaBatDau, ToaY2, .B_Bar_Bottom)

                End If
                ' Ve Level Tops
                ' A: Xu ly Phan Left
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 3 Then Draw_Section_SAN_Span_Bar_Thep_Mu_Left_Ex(toaX1, ToaY1 - SYS_GRAPHIC_Ao1, ToaY2, _
                                                                                                                .C_Bar_Top.B_BarLeft, _
                                                                                                                Data_Section_Support_List(IMDX - 1).B_Kieu_Goi_Doc_Lap)
                ' B: Xu ly Phan Right
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 4 Then
                    ' Only the last span's right-end top bar gets a label; the right-end bars of
                    ' interior spans are drawn without one.
                    If IMDX = Data_Section_Span_Num Then
                        Draw_Section_SAN_Span_Bar_Thep_Mu_Right_Ex(toaX2, ToaY1 - SYS_GRAPHIC_Ao1, ToaY2, .C_Bar_Top.C_BarRight, Data_Section_Support_List(IMDX).B_Kieu_Goi_Doc_Lap, True)
                    Else
                        Draw_Section_SAN_Span_Bar_Thep_Mu_Right_Ex(toaX2, ToaY1 - SYS_GRAPHIC_Ao1, ToaY2, .C_Bar_Top.C_BarRight, Data_Section_Support_List(IMDX).B_Kieu_Goi_Doc_Lap, False)
                    End If
                End If

                ' C: Dong thep MU Giua
                If .C_Bar_Top.A_Type = 5 Then
                    ' 2.1/ Ve Norlazo Ve San
                    Dim SwapX1 = toaX1
                    ' The type 5 bar runs Ao1 below the slab top and is pulled back Ao1 from any
                    ' support flagged B_Kieu_Goi_Doc_Lap. Its dots hang Ao2 below it, at ToaY1 -
                    ' AoY1 - AoY2.
                    If Data_Section_Support_List(IMDX - 1).B_Kieu_Goi_Doc_Lap = True Then SwapX1 = toaX1 + SYS_GRAPHIC_Ao1
                    Dim SwapX2 = toaX2
                    If Data_Section_Support_List(IMDX).B_Kieu_Goi_Doc_Lap = True Then SwapX2 = toaX2 - SYS_GRAPHIC_Ao1
                    Add_Line_SAN(SwapX1, ToaY1 - SYS_GRAPHIC_Ao1, SwapX2, ToaY1 - SYS_GRAPHIC_Ao1, SYS_L_VTS_STEEL)

                    ' 2.2/ Ve Dong thep Bot Chinh
                    tt_song = .C_Bar_Top.B_BarLeft.B_SNode.C_A
                    ' The spacing and label data for the type 5 bar come from B_BarLeft. The dots
                    ' are centred along the span and labelled at the middle dot, exactly as in the
                    ' bottom row.
                    soSNodeMoi = Math.Round(Return_Section_Nhip_Thong_Thuy(IMDX) / tt_song)

                    ToaBatDau = BasePoint_X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX - 1)) + _
                                (Return_Section_Nhip_Thong_Thuy(IMDX) - (soSNodeMoi - 1) * tt_song) / 2

                    For imDotK = 1 To soSNodeMoi
                        Dim NewX1 As Decimal = ToaBatDau + (imDotK - 1) * tt_song
                        Add_SNode_SAN(NewX1, ToaY1 - AoY1 - AoY2)
                    Next

                    ToaBatDau = BasePoint_X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX - 1)) + _
                                (Return_Section_Nhip_Thong_Thuy(IMDX) - (soSNodeMoi - 1) * tt_song) / 2 + _
                                Int(soSNodeMoi / 2) * tt_song
                    Add_Chi_Thep_Top(ToaBatDau, ToaY1, .C_Bar_Top.B_BarLeft)
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Draws a top bar starting at the span's left face X1: a horizontal at level Y1 out to X1 +
    ''' D_Lenght, then a vertical leg down to Y2 at that end, with section dots under it and a
    ''' label. At a support flagged B_Kieu_Goi_Doc_Lap the drawn bar starts Ao1 in from X1, but its
    ''' length is still measured from X1.
    ''' </summary>
    Public Sub Draw_Section_SAN_Span_Bar_Thep_Mu_Left_Ex(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, _
                                                    ByVal Bar_Info As DATA_SECTION_BAR_THEP_MU_INFO, ByVal isBienDocLap As Boolean)

        With Bar_Info
            ' Khai norlazo Toa Do
            Dim AoY1, AoY2 As Decimal
            AoY1 = SYS_GRAPHIC_Ao1
            AoY2 = SYS_GRAPHIC_Ao2
            Dim Lenght As Decimal
            ' Xac dinh Len Bar
            Lenght = .A_BAR.D_Lenght
            ' Xac dinh ToaDo Dau Bar
            Dim X11, Y11, Y21 As Decimal
            X11 = X1
            ' Xac dinh X1
            If isBienDocLap = True Then X11 = X11 + AoY1
            Y11 = Y1
            Y21 = Y2

            ' Ve Doan Truc
            Add_Line_SAN(X11, Y11, X1 + Lenght, Y11, SYS_L_VTS_STEEL)
            Add_Line_SAN(X1 + Lenght, Y11, X1 + Lenght, Y21, SYS_L_VTS_STEEL)

            Dim tt_song As Decimal
            Dim soSNodeMoi As Decimal
            Dim NewX1 As Decimal
            ' Ve Do Song phan doan
            tt_song = .B_SNode.C_A
            ' Dots are placed from the leg end back toward the support, Ao2 inside the leg and Ao2
            ' below the bar. For example, a length of 1000 and a spacing of 200 give 5 dots:
            ' X1+1000-Ao2, then 200 less each time, down to X1+200-Ao2. The label goes above the
            ' second dot, at the slab top Y1 + Ao1.
            soSNodeMoi = Math.Round((Lenght) / (tt_song))
            For imDotK As Integer = 1 To soSNodeMoi
                NewX1 = X1 + Lenght - AoY2 - (imDotK - 1) * tt_song
                Add_SNode_SAN(NewX1, Y1 - AoY2)
            Next

            ' Ve Text
            Add_Chi_Thep_Top(X1 + Lenght - AoY2 - tt_song, Y1 + AoY1, Bar_Info)
        End With

    End Sub
    ''' <summary>
    ''' Mirrors the left-end routine: from the span's right face X1, the bar runs left to X1 -
    ''' D_Lenght and drops to Y2 there. The start moves Ao1 left of X1 at a support flagged
    ''' B_Kieu_Goi_Doc_Lap. The label, above the first dot, is drawn only when isHaveGhiChuThep is
    ''' True.
    ''' </summary>
    Public Sub Draw_Section_SAN_Span_Bar_Thep_Mu_Right_Ex(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, _
                                                    ByVal Bar_Info As DATA_SECTION_BAR_THEP_MU_INFO, ByVal isBienDocLap As Boolean, _
                                                    ByVal isHaveGhiChuThep As Boolean)

        With Bar_Info
            ' Khai norlazo Toa Do
            Dim AoY1, AoY2 As Decimal
            AoY1 = SYS_GRAPHIC_Ao1
            AoY2 = SYS_GRAPHIC_Ao2
            Dim Lenght As Decimal
            ' Xac dinh Len Bar
            Lenght = .A_BAR.D_Lenght
            ' Xac dinh ToaDo Dau Bar
            Dim X11, Y11, Y21 As Decimal
            X11 = X1
            ' Xac dinh X1
            If isBienDocLap = True Then X11 = X11 - AoY1
            Y11 = Y1
            Y21 = Y2

            ' Ve Doan Truc
            Add_Line_SAN(X11, Y11, X1 - Lenght, Y11, SYS_L_VTS_STEEL)
            Add_Line_SAN(X1 - Lenght, Y11, X1 - Lenght, Y21, SYS_L_VTS_STEEL)

            Dim tt_song As Decimal
            Dim soSNodeMoi As Decimal
            Dim NewX1 As Decimal
            ' Ve Do Song phan doan
            tt_song = .B_SNode.C_A
            ' Dots start Ao2 inside the leg and step right toward the support. For example, a
            ' length of 1000 and a spacing of 200 give dots at X1-1000+Ao2, X1-800+Ao2, and so on
            ' up to X1-200+Ao2.
            soSNodeMoi = Math.Round((Lenght) / (tt_song))
            For imDotK As Integer = 1 To soSNodeMoi
                NewX1 = X1 - Lenght + AoY2 + (imDotK - 1) * tt_song
                Add_SNode_SAN(NewX1, Y1 - AoY2)
            Next
            ' Ve Text
            If isHaveGhiChuThep = True Then Add_Chi_Thep_Top(X1 - Lenght + AoY2, Y1 + AoY1, Bar_Info)
        End With

    End Sub
    ''' <summary>
    ''' Draws the bar parts at each support that join the span bars from
    ''' Draw_Section_SAN_Span_Bar_Ex. No* levels belong to the span on the left (IMDX) and Lo*
    ''' levels to the span on the right (IMDX+1). bhY1/bhY2 are the bottom bar levels and utY2/utY3
    ''' the top bar levels of those spans. At interior supports, bars either run straight through
    ''' under the D_Thep_Duoi_Lien_Tuc / E_Thep_Tren_Lien_Tuc flags or end inside the support with
    ''' an end detail.
    ''' </summary>
    Public Sub Draw_Section_SAN_Support_Bar_Ex(ByVal InsPoint As Point3d)
        ' Ve Thep Goi Tua
        Dim BasePoint_X, BasePoint_Y As Decimal
        BasePoint_X = InsPoint.X
        BasePoint_Y = InsPoint.Y
        Dim AoY1, AoY2 As Decimal
        Dim toaX1, toaX2 As Decimal
        Dim NoY1, NoY2 As Decimal
        Dim LoY1, LoY2 As Decimal
        Dim utY1, utY2, utY3 As Decimal
        Dim bhY1, bhY2 As Decimal

        AoY1 = SYS_GRAPHIC_Ao1
        AoY2 = SYS_GRAPHIC_Ao2

        ' The level variables are declared outside the loop, so the side an end support lacks
        ' keeps values from an earlier pass and still gets BasePoint_Y added. The end branches
        ' below read only the side that was set for them.
        For IMDX = 0 To Data_Section_Span_Num
            ' 1/ Tinh Toa Do D1
            toaX1 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Left(IMDX))
            toaX2 = Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(IMDX))

            ' 1.1/ Xac dinh Toa BO Thep Tren
            Select Case IMDX
                Case 0
                    LoY1 = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy
                    LoY2 = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy - Data_Section_Span_List(IMDX + 1).A_GEO.A_Thick
                    NoY1 = utY1
                    NoY2 = utY1
                    utY1 = LoY1
                    If Data_Section_Span_List(1).B_Bar_Bottom.A_Type = 2 Then
                        bhY2 = LoY2 + SYS_GRAPHIC_Ao1
                    Else
                        bhY2 = LoY2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If
                    utY3 = LoY1 - SYS_GRAPHIC_Ao1
                Case Data_Section_Span_Num
                    NoY1 = Data_Section_Span_List(IMDX).A_GEO.B_Dy
                    NoY2 = Data_Section_Span_List(IMDX).A_GEO.B_Dy - Data_Section_Span_List(IMDX).A_GEO.A_Thick
                    LoY1 = NoY1
                    LoY2 = NoY1
                    utY1 = NoY1
                    If Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.A_Type = 2 Then
                        bhY1 = NoY2 + SYS_GRAPHIC_Ao1
                    Else
                        bhY1 = NoY2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If

                    utY2 = NoY1 - SYS_GRAPHIC_Ao1
                Case Else
                    NoY1 = Data_Section_Span_List(IMDX).A_GEO.B_Dy
                    NoY2 = Data_Section_Span_List(IMDX).A_GEO.B_Dy - Data_Section_Span_List(IMDX).A_GEO.A_Thick
                    LoY1 = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy
                    LoY2 = Data_Section_Span_List(IMDX + 1).A_GEO.B_Dy - Data_Section_Span_List(IMDX + 1).A_GEO.A_Thick
                    utY1 = Math.Max(NoY1, LoY1)
                    If Data_Section_Span_List(IMDX).B_Bar_Bottom.A_Type = 2 Then
                        bhY1 = NoY2 + SYS_GRAPHIC_Ao1
                    Else
                        bhY1 = NoY2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If

                    If Data_Section_Span_List(IMDX + 1).B_Bar_Bottom.A_Type = 2 Then
                        bhY2 = LoY2 + SYS_GRAPHIC_Ao1
                    Else
                        bhY2 = LoY2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If

                    utY2 = NoY1 - SYS_GRAPHIC_Ao1
                    utY3 = LoY1 - SYS_GRAPHIC_Ao1
            End Select

            ' 2/ Tinh toa Do Mat Day Goi Tua
            toaX1 = toaX1 + BasePoint_X
            toaX2 = toaX2 + BasePoint_X

            ' 2.1/ Tinh Toa Do Bo Thep ben Trai
            NoY1 = NoY1 + BasePoint_Y
            NoY2 = NoY2 + BasePoint_Y
            utY2 = utY2 + BasePoint_Y
            bhY1 = bhY1 + BasePoint_Y

            ' 2.2/ Tinh Toa Do Bo Thep ben Phai
            LoY1 = LoY1 + BasePoint_Y
            LoY2 = LoY2 + BasePoint_Y
            utY3 = utY3 + BasePoint_Y
            bhY2 = bhY2 + BasePoint_Y

            ' 4/ Ve Goi Tua
            If IMDX = 0 Then
                ' 2.1/ Ve Level Bots
                If Data_Section_Span_List(1).B_Bar_Bottom.A_Type <> 1 Then
                    ' The bottom bar end at the first support is chosen by bar diameter B_Fi.
                    ' Below 10, it ends in a stepped hook: up Ao1 at Ao1+Ao2 from the outer face,
                    ' then 2*Ao1 back into the span. From 10 up, it ends in a slanted leg rising
                    ' 0.5*Ao1 over a run of Ao1. The part across the support is skipped when the
                    ' support is flagged B_Kieu_Goi_Doc_Lap.
                    If Data_Section_Span_List(1).B_Bar_Bottom.B_BAR.B_Fi < 10 Then
                        ' San dang Ban
                        If Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX2, bhY2, SYS_L_VTS_STEEL)
                        Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX1 + AoY1 + AoY2, bhY2 + AoY1, SYS_L_VTS_STEEL)
                        Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2 + AoY1, toaX1 + 3 * AoY1 + AoY2, bhY2 + AoY1, SYS_L_VTS_STEEL)
                    Else
                        ' 2.2/ Ve DU
                        If Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX2, bhY2, SYS_L_VTS_STEEL)
                        Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX1 + 2 * AoY1 + AoY2, bhY2 + 0.5 * AoY1, SYS_L_VTS_STEEL)
                    End If
                End If

                ' 4.1/ Ve Goi Tua Doan Mut
                If Data_Section_Span_List(1).C_Bar_Top.A_Type = 2 Or Data_Section_Span_List(1).C_Bar_Top.A_Type = 3 Or Data_Section_Span_List(1).C_Bar_Top.A_Type = 5 Then
                    ' A top bar of type 2, 3 or 5 in span 1 is carried across the first support at
                    ' utY3 and turned down to that span's soffit LoY2, Ao1 in from the support's
                    ' outer face.
                    If Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1 + AoY1, utY3, toaX2, utY3, SYS_L_VTS_STEEL)
                    Add_Line_SAN(toaX1 + AoY1, utY3, toaX1 + AoY1, LoY2, SYS_L_VTS_STEEL)
                End If
            Else
                If IMDX = Data_Section_Span_Num Then
                    ' 2.1/ Ve Level Bots
                    If Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.A_Type <> 1 Then
                        ' The last support mirrors the first, with the end details built leftward
                        ' from Ao1+Ao2 inside its right face.
                        If Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.B_BAR.B_Fi < 10 Then
                            ' San dang Ban
                            If Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1, bhY1, toaX2 - AoY1 - AoY2, bhY1, SYS_L_VTS_STEEL)
                            Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1, toaX2 - AoY1 - AoY2, bhY1 + AoY1, SYS_L_VTS_STEEL)
                            Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1 + AoY1, toaX2 - 3 * AoY1 - AoY2, bhY1 + AoY1, SYS_L_VTS_STEEL)
                        Else
                            ' 2.2/ Ve DU
                            If Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1, bhY1, toaX2 - AoY1 - AoY2, bhY1, SYS_L_VTS_STEEL)
                            Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1, toaX2 - 2 * AoY1 - AoY2, bhY1 + 0.5 * AoY1, SYS_L_VTS_STEEL)
                        End If
                    End If

                    ' 4.1/ Ve Goi Tua Doan Mut
                    If Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 2 Or Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 4 Or Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 5 Then
                        ' Types 2, 4 and 5 are the ones with a right-end top bar in the span
                        ' routine, so only they get the leg Ao1 inside the right face, down to
                        ' NoY2.
                        If Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False Then Add_Line_SAN(toaX1, utY2, toaX2 - AoY1, utY2, SYS_L_VTS_STEEL)
                        Add_Line_SAN(toaX2 - AoY1, utY2, toaX2 - AoY1, NoY2, SYS_L_VTS_STEEL)
                    End If
                Else
                    ' 2.1/ Ve Level Bots
                    If Data_Section_Support_List(IMDX).D_Thep_Duoi_Lien_Tuc = True Then
                        ' With D_Thep_Duoi_Lien_Tuc set, one straight line joins the left span's
                        ' bottom level to the right span's; it slopes when the two levels differ.
                        Add_Line_SAN(toaX1, bhY1, toaX2, bhY2, SYS_L_VTS_STEEL)
                    Else
                        ' Otherwise each span's bottom bar crosses the support and ends Ao1+Ao2
                        ' short of the far face: the left span's bar near toaX2 and the right
                        ' span's near toaX1. The hook-or-slant choice by B_Fi is the same as at
                        ' the end supports.
                        If Data_Section_Span_List(IMDX).B_Bar_Bottom.A_Type <> 1 Then
                            If Data_Section_Span_List(IMDX).B_Bar_Bottom.B_BAR.B_Fi < 10 Then
                                Add_Line_SAN(toaX1, bhY1, toaX2 - AoY1 - AoY2, bhY1, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1, toaX2 - AoY1 - AoY2, bhY1 + AoY1, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1 + AoY1, toaX2 - 3 * AoY1 - AoY2, bhY1 + AoY1, SYS_L_VTS_STEEL)
                            Else
                                Add_Line_SAN(toaX1, bhY1, toaX2 - AoY1 - AoY2, bhY1, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX2 - AoY1 - AoY2, bhY1, toaX2 - 2 * AoY1 - AoY2, bhY1 + 0.5 * AoY1, SYS_L_VTS_STEEL)
                            End If
                        End If

                        If Data_Section_Span_List(IMDX + 1).B_Bar_Bottom.A_Type <> 1 Then
                            If Data_Section_Span_List(IMDX + 1).B_Bar_Bottom.B_BAR.B_Fi < 10 Then
                                Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX2, bhY2, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX1 + AoY1 + AoY2, bhY2 + AoY1, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2 + AoY1, toaX1 + 3 * AoY1 + AoY2, bhY2 + AoY1, SYS_L_VTS_STEEL)
                            Else
                                Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX2, bhY2, SYS_L_VTS_STEEL)
                                Add_Line_SAN(toaX1 + AoY1 + AoY2, bhY2, toaX1 + 2 * AoY1 + AoY2, bhY2 + 0.5 * AoY1, SYS_L_VTS_STEEL)
                            End If
                        End If
                    End If


                    ' 4.1/ Ve Goi Tua Doan Mut
                    If Data_Section_Support_List(IMDX).E_Thep_Tren_Lien_Tuc Then
                        ' Continuous top steel is one line joining the left span's top bar level utY2 to the
                        ' right span's utY3.
                        Add_Line_SAN(toaX1, utY2, toaX2, utY3, SYS_L_VTS_STEEL)
                    Else
                        ' The left span's top bar, for types 2, 4 and 5, reaches to Ao1 short of
                        ' the support's right face and drops to its own soffit NoY2.
                        If Data_Section_Span_List(IMDX).C_Bar_Top.A_Type = 2 Or Data_Section_Span_List(IMDX).C_Bar_Top.A_Type = 4 Or Data_Section_Span_List(IMDX).C_Bar_Top.A_Type = 5 Then
                            Add_Line_SAN(toaX1, utY2, toaX2 - AoY1, utY2, SYS_L_VTS_STEEL)
                            Add_Line_SAN(toaX2 - AoY1, utY2, toaX2 - AoY1, NoY2, SYS_L_VTS_STEEL)
                        End If

                        ' The right span's top bar, for types 2, 3 and 5, mirrors this: from Ao1
                        ' inside the left face it drops to LoY2.
                        If Data_Section_Span_List(IMDX + 1).C_Bar_Top.A_Type = 2 Or Data_Section_Span_List(IMDX + 1).C_Bar_Top.A_Type = 3 Or Data_Section_Span_List(IMDX + 1).C_Bar_Top.A_Type = 5 Then
                            Add_Line_SAN(toaX1 + AoY1, utY3, toaX2, utY3, SYS_L_VTS_STEEL)
                            Add_Line_SAN(toaX1 + AoY1, utY3, toaX1 + AoY1, LoY2, SYS_L_VTS_STEEL)
                        End If
                    End If

                End If
            End If

        Next

    End Sub

End Module
