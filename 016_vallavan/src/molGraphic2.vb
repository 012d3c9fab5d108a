' Draws a plan sketch of a pile cap into a bitmap shown in the main form's model picture box.
' GRAPHIC_Draw_Model creates a bitmap the size of the picture box and calls
' GRAPHIC_Xac_Dinh_Ty_Le_Ve to set the shared scale and origin (SYS_GRAPHIC_Draw_Scale,
' SYS_GRAPHIC_Draw_Xo, SYS_GRAPHIC_Draw_Yo). It then draws the outline with its beam stubs, the
' piles and the columns, in that order, so later items lie on top. Every drawing routine maps
' model coordinates to pixels through GRAPHIC_Doi_Toa_Do_X and GRAPHIC_Doi_Toa_Do_Y, so the scale
' routine must run before any of them. Geometry comes from the first row of Data_Pilecap_Table,
' from every row of Data_Pile_Table and Data_Column_Table, and from the column-edit text boxes.
Imports System.Drawing

Module molGraphic2
'Chuong trinh nay se khai norlazo cac thu tuc dung ve sketch cho RAFT

Sub GRAPHIC_Xac_Dinh_Ty_Le_Ve(ByRef bm As Bitmap)
    'Tinh toan he so ty le bang cach so sanh chieu Lx va Ly voi kich thuoc can ve = sketch_Width, sketch_Height
    Dim sketch_Width, sketch_Height As Decimal
    Dim sketch_Lx, sketch_Ly As Integer
    sketch_Width = bm.Width
    sketch_Height = bm.Height

    ' Only the first row of the pile cap table is read, so an empty table throws here.
    sketch_Lx = Data_Pilecap_Table.Rows(0)("lx")
    sketch_Ly = Data_Pilecap_Table.Rows(0)("ly")

    ' With a zero or negative size the scale falls back to 1, and the origin keeps whatever values
    ' it already had.
    If sketch_Lx <= 0 Or sketch_Ly <= 0 Then
        SYS_GRAPHIC_Draw_Scale = 1
    Else
        ' sl is a margin of 50 pixels kept on every side, so the usable area is the bitmap less
        ' 100 pixels in each direction.
        Dim sl As Decimal = 50
        ' The smaller ratio is taken so the whole cap fits both ways; e.g. a 600 x 400 bitmap with
        ' lx = 1000 and ly = 500 gives min(500/1000, 300/500) = 0.5.
        SYS_GRAPHIC_Draw_Scale = Math.Min((sketch_Width - 2 * sl) / sketch_Lx, (sketch_Height - 2 * sl) / sketch_Ly)
        ' The model origin is placed at the bitmap centre, so a cap centred on (0,0) is centred in
        ' the sketch; here Xo = 300 and Yo = 200.
        SYS_GRAPHIC_Draw_Xo = sketch_Width / 2
        SYS_GRAPHIC_Draw_Yo = sketch_Height / 2
    End If

End Sub

''' <summary>
''' Maps a model X to a pixel column; with Xo = 300 and scale 0.5, X = -500 maps to 50.
''' </summary>
Function GRAPHIC_Doi_Toa_Do_X(ByVal X As Decimal) As Decimal
    GRAPHIC_Doi_Toa_Do_X = SYS_GRAPHIC_Draw_Xo + X * SYS_GRAPHIC_Draw_Scale
End Function
''' <summary>
''' Subtracts because pixel rows grow downward while model Y grows upward; with Yo = 200 and scale
''' 0.5, Y = 250 maps to 75, near the top.
''' </summary>
Function GRAPHIC_Doi_Toa_Do_Y(ByVal Y As Decimal) As Decimal
    GRAPHIC_Doi_Toa_Do_Y = SYS_GRAPHIC_Draw_Yo - Y * SYS_GRAPHIC_Draw_Scale
End Function

''' <summary>
''' Each call opens and disposes its own Graphics on the bitmap, and the Decimal coordinates reach
''' DrawLine as Single.
''' </summary>
Sub GRAPHIC_Add_Line2(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
    've 1 doan line trong anh bm
    Using drawer = Graphics.FromImage(bm)
        drawer.DrawLine(tPen, X1, Y1, X2, Y2)
    End Using
End Sub

''' <summary>
''' Corners may be given in any order: Min picks the top-left and Abs the size, so (10,40)-(30,20)
''' becomes a 20 x 20 box at (10,20).
''' </summary>
Sub GRAPHIC_Add_Rectangule(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
    've 1 hinh chu nhat trong anh bm
    Using drawer = Graphics.FromImage(bm)
        drawer.DrawRectangle(tPen, Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X1 - X2), Math.Abs(Y1 - Y2))
    End Using
End Sub

''' <summary>
''' X and Y are the top-left corner of the text's layout box in pixels; the font and the Graphics
''' are created and disposed on every call.
''' </summary>
Sub GRAPHIC_Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal)
    've 1 doan van ban
    Using sysFont As System.Drawing.Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular), drawer = Graphics.FromImage(bm)
        drawer.DrawString(tText, sysFont, Brushes.White, X, Y)
    End Using
End Sub

''' <summary>
''' Draws a 30-pixel black disc with a blue ring centred on (X,Y), then writes the label 7 pixels
''' left and 10 up so a short label sits roughly in the middle.
''' </summary>
Sub GRAPHIC_Add_Axis_Label(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal tLabel As String)
    Dim drawer = Graphics.FromImage(bm)
    drawer.FillEllipse(Brushes.Black, X - 15, Y - 15, 30, 30)
    drawer.DrawEllipse(Pens.Blue, X - 15, Y - 15, 30, 30)
    GRAPHIC_Add_Text(bm, tLabel, X - 7, Y - 10)
End Sub

''' <summary>
''' Centre and radius become the bounding square that DrawEllipse needs: top-left at the centre
''' minus R, side 2R.
''' </summary>
Sub GRAPHIC_Add_Circle2c(bm As Bitmap, ByVal Center_X As Decimal, Center_Y As Decimal, R As Decimal, tPen As Pen)
    've 1 duong tron trong anh bm, tam (Center_X,Center_Y), ban kinh R
    Dim drawer = Graphics.FromImage(bm)
    drawer.DrawEllipse(tPen, Center_X - R, Center_Y - R, 2 * R, 2 * R)
End Sub

Sub GRAPHIC_Add_SNode2(bm As Bitmap, ByVal Center_X As Decimal, Center_Y As Decimal)
    've 1 node trong anh bm, tam (Center_X,Center_Y)
    Dim R As Decimal = 10 * SYS_GRAPHIC_Draw_Scale
    GRAPHIC_Add_Circle2c(bm, Center_X, Center_Y, R, Pens.Red)
End Sub

''' <summary>
''' Puts a blank bitmap of the picture box's current size in place of the old image.
''' </summary>
Sub GRAPHIC_Clear_Pic(pic As PictureBox)
    Dim w = pic.Width
    Dim h = pic.Height
    Dim bm As New Bitmap(w, h)
    Dim oldImage = pic.Image
    ' The old image is disposed only after the new one is assigned, so the picture box never holds
    ' a disposed bitmap.
    pic.Image = bm
    If oldImage IsNot Nothing Then oldImage.Dispose()
End Sub

Sub GRAPHIC_Draw_Model()
    've lai model cho cong trinh nay. Muc tieu la o sketch se hien thi cac object hien tai 1 cach ro nhat
    'thu tu ve theo tung layer va object xuat hien truoc
    'cac object cung layer neu xuat hien truoc se de bi che boi nhung object xuat hien sau
    'mac dinh se tu tinh toan he so ty le thu nho cho sketch theo kich thuoc cua sketch va gia tri Lx,Ly

    Try
        ' Any exception in the steps below, such as an empty table or non-numeric text in the
        ' column-edit boxes, is swallowed, and the picture box keeps its previous image.
        Dim w = frmMain1c.picModel.Width
        Dim h = frmMain1c.picModel.Height
        Dim bm As New Bitmap(w, h)
        ' Must come before any drawing, since every drawing routine reads the scale and origin set
        ' here.
        GRAPHIC_Xac_Dinh_Ty_Le_Ve(bm)

        'Thu tu ve
        '   - border
        '   - pile
        '   - column
        GRAPHIC_Draw_Border_Ex(bm)
        GRAPHIC_Draw_Pile_Ex(bm)
        GRAPHIC_Draw_Column_Ex(bm)

        ' Same swap-then-dispose order as GRAPHIC_Clear_Pic.
        Dim oldImage = frmMain1c.picModel.Image
        frmMain1c.picModel.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()

    Catch ex As Exception
    End Try

End Sub

''' <summary>
''' Draws the pile cap outline in lime green, with corners optionally cut and gaps left where beams
''' meet the edges, then draws the beam stubs.
''' </summary>
Sub GRAPHIC_Draw_Border_Ex(ByRef bm As Bitmap)
    ' Lx,Ly: Kich thuoc hinh chu nhat
    Dim Lx, Ly, Lx1, Ly1 As Integer
    Dim so_canh As Integer
    Dim phuong_ve As Integer
    Dim is_x_section As Integer

    Lx = Data_Pilecap_Table.Rows(0)("lx")
    Ly = Data_Pilecap_Table.Rows(0)("ly")
    Lx1 = Data_Pilecap_Table.Rows(0)("lx1")
    Ly1 = Data_Pilecap_Table.Rows(0)("ly1")
    ' so_canh selects a plain rectangle (1), one cut corner (2) or two cut corners (3), and
    ' phuong_ve selects which corners; any other value draws no outline, though the beam stubs are
    ' still drawn.
    so_canh = Data_Pilecap_Table.Rows(0)("so_canh")
    phuong_ve = Data_Pilecap_Table.Rows(0)("phuong_ve")
    is_x_section = Data_Pilecap_Table.Rows(0)("is_x_section")

    Dim is_have_beam_left, is_have_beam_right, is_have_beam_up, is_have_beam_down As Boolean
    Dim beam_xl, beam_bl, beam_hl As Decimal
    Dim beam_xr, beam_br, beam_hr As Decimal
    Dim beam_xu, beam_bu, beam_hu As Decimal
    Dim beam_xd, beam_bd, beam_hd As Decimal
    is_have_beam_left = Data_Pilecap_Table.Rows(0)("is_have_beam_left")
    is_have_beam_right = Data_Pilecap_Table.Rows(0)("is_have_beam_right")
    is_have_beam_up = Data_Pilecap_Table.Rows(0)("is_have_beam_up")
    is_have_beam_down = Data_Pilecap_Table.Rows(0)("is_have_beam_down")
    beam_xl = Data_Pilecap_Table.Rows(0)("beam_xl")
    beam_bl = Data_Pilecap_Table.Rows(0)("beam_bl")
    beam_hl = Data_Pilecap_Table.Rows(0)("beam_hl")
    beam_xr = Data_Pilecap_Table.Rows(0)("beam_xr")
    beam_br = Data_Pilecap_Table.Rows(0)("beam_br")
    beam_hr = Data_Pilecap_Table.Rows(0)("beam_hr")
    beam_xu = Data_Pilecap_Table.Rows(0)("beam_xu")
    beam_bu = Data_Pilecap_Table.Rows(0)("beam_bu")
    beam_hu = Data_Pilecap_Table.Rows(0)("beam_hu")
    beam_xd = Data_Pilecap_Table.Rows(0)("beam_xd")
    beam_bd = Data_Pilecap_Table.Rows(0)("beam_bd")
    beam_hd = Data_Pilecap_Table.Rows(0)("beam_hd")

    'Xac dinh theo hinh chu nhat
    Dim x_min, x_max As Decimal
    Dim y_min, y_max As Decimal
    ' The outline is an Lx by Ly rectangle centred on the model origin.
    x_min = -Lx / 2
    x_max = Lx / 2
    y_min = -Ly / 2
    y_max = Ly / 2

    ' cac bien nay dung khi dam trai va dam phai lech so voi phan trung tam
    Dim X_min_beam_left, X_max_beam_left As Decimal
    ' Without a beam the gap stays 0..0, so after conversion both ends land on the same pixel, the
    ' two segments of that edge meet, and the edge looks unbroken.
    X_min_beam_left = 0
    X_max_beam_left = 0
    If is_have_beam_left = True Then
        ' beam_xl is the beam's centre along the left edge (a model Y) and beam_bl its width, so
        ' the gap spans the centre plus or minus half the width.
        X_min_beam_left = beam_xl - beam_bl / 2
        X_max_beam_left = beam_xl + beam_bl / 2
    End If
    Dim X_min_beam_right, X_max_beam_right As Decimal
    X_min_beam_right = 0
    X_max_beam_right = 0
    If is_have_beam_right = True Then
        X_min_beam_right = beam_xr - beam_br / 2
        X_max_beam_right = beam_xr + beam_br / 2
    End If

    Dim Y_min_beam_up, Y_max_beam_up As Decimal
    Y_min_beam_up = 0
    Y_max_beam_up = 0
    If is_have_beam_up = True Then
        ' For the top and bottom beams, the same centre and width give a range along the
        ' horizontal edge, in model X.
        Y_min_beam_up = beam_xu - beam_bu / 2
        Y_max_beam_up = beam_xu + beam_bu / 2
    End If

    Dim Y_min_beam_down, Y_max_beam_down As Decimal
    Y_min_beam_down = 0
    Y_max_beam_down = 0
    If is_have_beam_down = True Then
        Y_min_beam_down = beam_xd - beam_bd / 2
        Y_max_beam_down = beam_xd + beam_bd / 2
    End If

    ' Chuyen doi toa do theo he so ty le SYS_GRAPHIC_Draw_Scale
    x_min = GRAPHIC_Doi_Toa_Do_X(x_min)
    x_max = GRAPHIC_Doi_Toa_Do_X(x_max)

    ' Top and bottom beam ranges lie along X, so they use the X conversion.
    Y_min_beam_up = GRAPHIC_Doi_Toa_Do_X(Y_min_beam_up)
    Y_max_beam_up = GRAPHIC_Doi_Toa_Do_X(Y_max_beam_up)
    Y_min_beam_down = GRAPHIC_Doi_Toa_Do_X(Y_min_beam_down)
    Y_max_beam_down = GRAPHIC_Doi_Toa_Do_X(Y_max_beam_down)

    y_min = GRAPHIC_Doi_Toa_Do_Y(y_min)
    y_max = GRAPHIC_Doi_Toa_Do_Y(y_max)

    ' Left and right beam ranges lie along the vertical edges, so they use the Y conversion;
    ' because of the flip, the min end lands below the max end on screen.
    X_min_beam_left = GRAPHIC_Doi_Toa_Do_Y(X_min_beam_left)
    X_max_beam_left = GRAPHIC_Doi_Toa_Do_Y(X_max_beam_left)
    X_min_beam_right = GRAPHIC_Doi_Toa_Do_Y(X_min_beam_right)
    X_max_beam_right = GRAPHIC_Doi_Toa_Do_Y(X_max_beam_right)

    ' Lx1 and Ly1 are the corner cut lengths; because they are Integer, the scaled pixel values
    ' are rounded.
    Lx1 = Lx1 * SYS_GRAPHIC_Draw_Scale
    ' Ly1 is negated for the screen's downward Y, so y_max - Ly1 moves down from the top edge and
    ' y_min + Ly1 moves up from the bottom edge, both inward.
    Ly1 = -Ly1 * SYS_GRAPHIC_Draw_Scale

    Select Case so_canh
        ' Plain rectangle: each edge is two segments split around its beam gap, traced left, top,
        ' right, then bottom.
        Case 1
            GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
            GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)

            GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
            GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)

            GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
            GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)

            GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
            GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
        Case 2
            Select Case phuong_ve
                ' One cut corner, top-left: the left edge stops Ly1 below the top, and a diagonal
                ' joins it to a point Lx1 along the top edge.
                Case 1
                    GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max - Ly1, x_min + Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)

                    GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
                ' One cut corner, top-right: the top edge stops Lx1 short of the right edge and a
                ' diagonal drops to the right edge.
                Case 2
                    GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max - Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max - Lx1, y_max, x_max, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max - Ly1, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
                ' One cut corner, bottom-left: the outline starts Ly1 above the bottom and closes
                ' with a diagonal from Lx1 along the bottom edge.
                Case 3
                    GRAPHIC_Add_Line2(bm, x_min, y_min + Ly1, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min + Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_min, x_min, y_min + Ly1, Pens.LimeGreen)
                ' One cut corner, bottom-right: the right edge stops Ly1 above the bottom and a
                ' diagonal meets the bottom edge Lx1 from the right.
                Case 4
                    GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min + Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min + Ly1, x_max - Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_down, y_min, x_max - Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
            End Select
        Case 3
            Select Case phuong_ve
                ' Two cut corners, both on the top edge.
                Case 1
                    GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max - Ly1, x_min + Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max - Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max - Lx1, y_max, x_max, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max - Ly1, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
                ' Two cut corners, both on the bottom edge.
                Case 2
                    GRAPHIC_Add_Line2(bm, x_min, y_min + Ly1, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min + Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min + Ly1, x_max - Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max - Lx1, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min + Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_min, x_min, y_min + Ly1, Pens.LimeGreen)
                ' Two cut corners, both on the left edge.
                Case 3
                    GRAPHIC_Add_Line2(bm, x_min, y_min + Ly1, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max - Ly1, x_min + Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)

                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min + Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min + Lx1, y_min, x_min, y_min + Ly1, Pens.LimeGreen)
                ' Two cut corners, both on the right edge.
                Case 4
                    GRAPHIC_Add_Line2(bm, x_min, y_min, x_min, X_min_beam_left, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, X_max_beam_left, x_min, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_min, y_max, Y_min_beam_up, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_max_beam_up, y_max, x_max - Lx1, y_max, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max - Lx1, y_max, x_max, y_max - Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_max - Ly1, x_max, X_max_beam_right, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, X_min_beam_right, x_max, y_min + Ly1, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max, y_min + Ly1, x_max - Lx1, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, x_max - Lx1, y_min, Y_max_beam_down, y_min, Pens.LimeGreen)
                    GRAPHIC_Add_Line2(bm, Y_min_beam_down, y_min, x_min, y_min, Pens.LimeGreen)
            End Select
    End Select
    ' ve cac dam
    If is_have_beam_up = True Then GRAPHIC_Draw_Beam_X(bm, Y_min_beam_up, Y_max_beam_up, y_max, True)
    If is_have_beam_down = True Then GRAPHIC_Draw_Beam_X(bm, Y_min_beam_down, Y_max_beam_down, y_min, False)
    If is_have_beam_left = True Then GRAPHIC_Draw_Beam_Y(bm, x_min, X_min_beam_left, X_max_beam_left, True)
    If is_have_beam_right = True Then GRAPHIC_Draw_Beam_Y(bm, x_max, X_min_beam_right, X_max_beam_right, False)
End Sub

''' <summary>
''' Draws a stub 20 pixels outward from a horizontal edge at Y, above it for the top edge and below
''' it for the bottom, with light green sides at X1 and X2 and a red end line; the length does not
''' change with the scale.
''' </summary>
Sub GRAPHIC_Draw_Beam_X(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, is_Top As Boolean)
    If is_Top = True Then
        GRAPHIC_Add_Line2(bm, X1, Y, X1, Y - 20, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X2, Y, X2, Y - 20, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X1, Y - 20, X2, Y - 20, Pens.Red)
    Else
        GRAPHIC_Add_Line2(bm, X1, Y, X1, Y + 20, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X2, Y, X2, Y + 20, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X1, Y + 20, X2, Y + 20, Pens.Red)
    End If
End Sub

''' <summary>
''' Works like GRAPHIC_Draw_Beam_X for a vertical edge at X, going 20 pixels left or right between
''' Y1 and Y2.
''' </summary>
Sub GRAPHIC_Draw_Beam_Y(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, is_Left As Boolean)
    If is_Left = True Then
        GRAPHIC_Add_Line2(bm, X, Y1, X - 20, Y1, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X, Y2, X - 20, Y2, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X - 20, Y1, X - 20, Y2, Pens.Red)
    Else
        GRAPHIC_Add_Line2(bm, X, Y1, X + 20, Y1, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X, Y2, X + 20, Y2, Pens.LightGreen)
        GRAPHIC_Add_Line2(bm, X + 20, Y1, X + 20, Y2, Pens.Red)
    End If
End Sub

''' <summary>
''' Draws every row of Data_Pile_Table as a gray square with the cap's pile size and a blue cross
''' through its centre.
''' </summary>
Sub GRAPHIC_Draw_Pile_Ex(ByRef bm As Bitmap)
    Dim pile_shape As Integer
    Dim pile_size As Integer
    pile_shape = Data_Pilecap_Table.Rows(0)("pile_shape")
    pile_size = Data_Pilecap_Table.Rows(0)("pile_size")

    ' pile_size is Integer, so the scaled side is rounded to whole pixels; e.g. 300 at scale 0.5
    ' gives 150.
    pile_size = pile_size * SYS_GRAPHIC_Draw_Scale
    Dim X, Y As Decimal
    For Each row As DataRow In Data_Pile_Table.Rows
        X = row("x")
        Y = row("y")
        X = GRAPHIC_Doi_Toa_Do_X(X)
        Y = GRAPHIC_Doi_Toa_Do_Y(Y)
        've coc voi cac thong tin trong row
        GRAPHIC_Add_Rectangule(bm, X - pile_size / 2, Y - pile_size / 2, X + pile_size / 2, Y + pile_size / 2, Pens.Gray)
        ' The cross arms are 10% longer than the side so they stick out past the square: 165
        ' pixels across a 150-pixel square.
        GRAPHIC_Add_Line2(bm, X - pile_size * 1.1 / 2, Y, X + pile_size * 1.1 / 2, Y, Pens.Blue)
        GRAPHIC_Add_Line2(bm, X, Y - pile_size * 1.1 / 2, X, Y + pile_size * 1.1 / 2, Pens.Blue)
    Next row
End Sub

''' <summary>
''' Draws each stored column as a cyan rectangle, then draws the column currently typed into the
''' edit boxes in pink on top.
''' </summary>
Sub GRAPHIC_Draw_Column_Ex(ByRef bm As Bitmap)
    Dim Cx, Cy As Decimal
    Dim X, Y As Decimal
    For Each row As DataRow In Data_Column_Table.Rows
        Cx = row("Cx")
        Cy = row("Cy")
        X = row("x")
        Y = row("y")
        ' Cx and Cy are the column's sizes along X and Y, scaled to pixels, while x and y give its
        ' centre.
        Cx = Cx * SYS_GRAPHIC_Draw_Scale
        Cy = Cy * SYS_GRAPHIC_Draw_Scale
        X = GRAPHIC_Doi_Toa_Do_X(X)
        Y = GRAPHIC_Doi_Toa_Do_Y(Y)
        've o cot voi cac thong tin trong row
        Using colPen As New Pen(Color.Cyan, 3)
            GRAPHIC_Add_Rectangule(bm, X - Cx / 2, Y - Cy / 2, X + Cx / 2, Y + Cy / 2, colPen)
        End Using
    Next row

    'Ve cot dang chinh sua

    Dim Cx_Edit, Cy_Edit As Decimal
    ' CDbl throws on text that is not a number; under GRAPHIC_Draw_Model that aborts the whole
    ' redraw.
    Cx_Edit = CDbl(frmMain1c.txtCOL_Cx.Text)
    Cy_Edit = CDbl(frmMain1c.txtCOL_Cy.Text)
    X = CDbl(frmMain1c.txtCOL_X.Text)
    Y = CDbl(frmMain1c.txtCOL_Y.Text)

    Cx_Edit = Cx_Edit * SYS_GRAPHIC_Draw_Scale
    Cy_Edit = Cy_Edit * SYS_GRAPHIC_Draw_Scale
    X = GRAPHIC_Doi_Toa_Do_X(X)
    Y = GRAPHIC_Doi_Toa_Do_Y(Y)
    've o cot voi cac thong tin trong row
    Using editPen As New Pen(Color.Pink, 1)
        ' Drawn last with a thin pen so the column being edited stays visible over the stored
        ' columns.
        GRAPHIC_Add_Rectangule(bm, X - Cx_Edit / 2, Y - Cy_Edit / 2, X + Cx_Edit / 2, Y + Cy_Edit / 2, editPen)
    End Using

End Sub

End Module
