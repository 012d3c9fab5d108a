' Loads and saves the slab drawing settings and draws bottom slab reinforcement through the
' beam-plan steel-block inserter. Work_Log_Load reads the last-used bar settings (diameter,
' spacing, bar type, L1, L3, direction) into SYS_Work_Log and copies them to the palette.
' CONFIG_Load fills SYS_Config_SAN and the text-height, symbol, cover and lap globals from a
' random-access file in the Data folder beside the assembly, and CONFIG_Save writes that record
' back. The DRAW routines read diameter and spacing from SYS_Work_Log and cover from
' SYS_Config_SAN, so both loads must run before any drawing. Direction 1 forces a horizontal bar,
' direction 2 a vertical one, and any other value keeps the picked slope.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports vallavan.Mat_Bang_Dam

Partial Module mdlVeSan


    Public Sub Work_Log_Load()
        Dim appPath As String = Return_App_Path_SAN() & "Data" & "\" & "csd3.arx"
        Dim f As Integer = FreeFile()
        Try
            ' The file is opened in Random mode with a record length equal to the structure size,
            ' and FileGet fills SYS_Work_Log from the first record. A missing or unreadable file
            ' drops into the Catch, which sets defaults only for fields B to G.
            FileOpen(f, appPath, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Work_Log))
            FileGet(f, SYS_Work_Log)
        Catch ex As Exception
            'Vẽ với cấu hình mặc định
            SYS_Work_Log.B_FI = 8
            SYS_Work_Log.C_A = 150
            SYS_Work_Log.D_BarType = 1
            SYS_Work_Log.E_L1 = 150
            SYS_Work_Log.F_L3 = 150
            SYS_Work_Log.G_PHUONG = 1
        End Try
        ' FileClose runs after both the success path and the Catch, so the file number from
        ' FreeFile is released either way.
        FileClose(f)

        With myPalette
            ' A_Draw_Scale_SAN gets no default in the Catch, so after a failed read it shows
            ' whatever value the structure already held.
            .txtTyLeBanVe.Text = SYS_Work_Log.A_Draw_Scale_SAN

            .txtBar_Fi.Text = SYS_Work_Log.B_FI
            .txtBar_A.Text = SYS_Work_Log.C_A
            ' The global bar type is assigned before Set_Pic_Bar_Type is called, so anything that
            ' call reads from SYS_BAR_TYPE sees the loaded value.
            SYS_BAR_TYPE = SYS_Work_Log.D_BarType
            Set_Pic_Bar_Type()


            .txtL1.Text = SYS_Work_Log.E_L1
            .txtL3.Text = SYS_Work_Log.F_L3

            ' Codes 1, 2 and 3 select the X, Y and other-direction options. Any other stored value
            ' leaves the radio buttons unchanged.
            Select Case SYS_Work_Log.G_PHUONG
                Case 1
                    .optPhuongX.Checked = True
                Case 2
                    .optPhuongY.Checked = True
                Case 3
                    .optPhuongKhac.Checked = True
            End Select


        End With

    End Sub

    Public Sub CONFIG_Save()
        Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location()
        Dim parentPath As String = System.IO.Directory.GetParent(appPath).ToString
        ' A trailing separator is added only when the parent path lacks one, so the result is
        ' always parent\Data\csd1.arx.
        If parentPath.Right(1) <> "\" Then parentPath = parentPath & "\"

        Dim FilePath As String = parentPath & "Data" & "\" & "csd1.arx"

        ' The old file is deleted first because opening an existing file for random write does not
        ' shorten it. Without the delete, bytes beyond the first record would survive.
        If System.IO.File.Exists(FilePath) = True Then
            System.IO.File.Delete(FilePath)
        End If

        'Mo File chuan bi ghi
        Dim f As Integer = FreeFile()
        FileOpen(f, FilePath, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(SYS_Config_SAN))
        ' The whole SYS_Config_SAN structure is written as record 1, the same record CONFIG_Load
        ' reads back.
        FilePut(f, SYS_Config_SAN, 1)
        FileClose(f)
    End Sub

    Public Sub CONFIG_Load()
        Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location()
        Dim parentPath As String = System.IO.Directory.GetParent(appPath).ToString
        If parentPath.Right(1) <> "\" Then parentPath = parentPath & "\"
        Dim FilePath As String = parentPath & "Data" & "\" & "csd1.arx"

        Dim f As Integer = FreeFile()
        ' CONFIG_Load has three outcomes: a read file, a corrupt file, or no file. Only the
        ' missing-file branch assigns defaults.
        If System.IO.File.Exists(FilePath) Then
            'Bat dau mo File cau hinh
            Try
                FileOpen(f, FilePath, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Config_SAN))
                FileGet(f, SYS_Config_SAN)
                ' The globals are copied only after FileGet succeeds. E_Khoang_cach_thep_cau_tao
                ' stays in the structure and is not copied to a global here.
                FileClose(f)
                'Lấy các thông số mặc định vào biến
                SYS_Text_Height = SYS_Config_SAN.A_TextHeight
                SYS_A_Symbol = SYS_Config_SAN.B_A_Symbol

                SYS_SLAB_Chieu_dai_noi_chong = SYS_Config_SAN.C_Chieu_dai_noi_chong
                SYS_SLAB_Ao = SYS_Config_SAN.D_Lop_norlazo_ve
            Catch ex As Exception
                ' On a failed read the file is closed and deleted, and the globals keep their
                ' previous values. The next call then finds no file and applies the defaults.
                FileClose(f)
                System.IO.File.Delete(FilePath)
            End Try
        Else
            'Neu chua co File thi dung gia tri mac dinh
            SYS_Text_Height = 2.5
            SYS_A_Symbol = "a"
            SYS_SLAB_Ao = 30
            SYS_SLAB_Chieu_dai_noi_chong = 30
            ' The defaults are also copied into SYS_Config_SAN, with 200 for
            ' E_Khoang_cach_thep_cau_tao, so a later CONFIG_Save writes a complete record.
            SYS_Config_SAN.A_TextHeight = SYS_Text_Height
            SYS_Config_SAN.B_A_Symbol = SYS_A_Symbol
            SYS_Config_SAN.C_Chieu_dai_noi_chong = SYS_SLAB_Chieu_dai_noi_chong
            SYS_Config_SAN.D_Lop_norlazo_ve = SYS_SLAB_Ao
            SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 200
        End If


    End Sub

    '+++++++++++++++CApnhatSAN
    Function Xoay_Goc_Ve_Chuan_Quy_Uoc(ByVal Anfa As Double) As Double
        ' Angles are compared after rounding to 4 decimals, so values within about 0.00005 of ±π/2
        ' count as equal to it. Anything above π/2 or at or below −π/2 is turned by −π. For
        ' example, 2.0 becomes about −1.1416, π/2 is kept, and −π/2 becomes about −4.712.
        If Math.Round(Anfa, 4) > Math.Round(Math.PI / 2, 4) Or _
                Math.Round(Anfa, 4) <= Math.Round(-Math.PI / 2, 4) Then Xoay_Goc_Ve_Chuan_Quy_Uoc = Anfa - Math.PI Else Xoay_Goc_Ve_Chuan_Quy_Uoc = Anfa
    End Function


    ''' <summary>
    ''' The first option matches the literal "Không có thép" and the others match module constants.
    ''' Text that matches none of them returns 0, the Integer default.
    ''' </summary>
    Function Return_Section_Bar_Type_Bottom_ID_by_Text(ByVal tText As String) As Integer
        Dim tID As Integer
        Select Case tText
            Case "Không có thép"
                tID = 1
            Case SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_02_CHAM_PHIA_TREN
                tID = 2
            Case SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_03_CHAM_PHIA_DUOI
                tID = 3
        End Select

        Return tID
    End Function
    ''' <summary>
    ''' This is the inverse of Return_Section_Bar_Type_Bottom_ID_by_Text. An ID outside 1 to 3
    ''' returns an empty string, so only IDs 1 to 3 survive a round trip.
    ''' </summary>
    Function Return_Section_Bar_Type_Bottom_Text_by_ID(ByVal tType_ID As Integer) As String
        Dim tText As String = ""
        Select Case tType_ID
            Case 1
                tText = "Không có thép"
            Case 2
                tText = SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_02_CHAM_PHIA_TREN
            Case 3
                tText = SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_03_CHAM_PHIA_DUOI
        End Select
        Return tText
    End Function

    ''' <summary>
    ''' Top bar types use IDs 1 to 5, with 1 meaning no steel as in the bottom mapping. Unmatched
    ''' text returns 0.
    ''' </summary>
    Function Return_Section_Bar_Type_Top_ID_by_Text(ByVal tText As String) As Integer
        Dim tID As Integer
        Select Case tText
            Case "Không có thép"
                tID = 1
            Case SYS_TEXT_SECTION_BAR_TYPE_TOP_02_THEP_MU_HAI_BEN
                tID = 2
            Case SYS_TEXT_SECTION_BAR_TYPE_TOP_03_THEP_MU_BEN_TRAI
                tID = 3
            Case SYS_TEXT_SECTION_BAR_TYPE_TOP_04_THEP_MU_BEN_PHAI
                tID = 4
            Case SYS_TEXT_SECTION_BAR_TYPE_TOP_05_THEP_LOP_TREN_DAY_DU
                tID = 5
        End Select

        Return tID
    End Function
    ''' <summary>
    ''' An ID outside 1 to 5 returns an empty string.
    ''' </summary>
    Function Return_Section_Bar_Type_Top_Text_by_ID(ByVal tType_ID As Integer) As String
        Dim tText As String = ""
        Select Case tType_ID
            Case 1
                tText = "Không có thép"
            Case 2
                tText = SYS_TEXT_SECTION_BAR_TYPE_TOP_02_THEP_MU_HAI_BEN
            Case 3
                tText = SYS_TEXT_SECTION_BAR_TYPE_TOP_03_THEP_MU_BEN_TRAI
            Case 4
                tText = SYS_TEXT_SECTION_BAR_TYPE_TOP_04_THEP_MU_BEN_PHAI
            Case 5
                tText = SYS_TEXT_SECTION_BAR_TYPE_TOP_05_THEP_LOP_TREN_DAY_DU
        End Select
        Return tText
    End Function

    '--------------------FORM MESSAGE (THONG NORLAZO)------------------------------
    Sub Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()
        ' A single critical message box shared by the input-validation paths.
        MsgBox("Giá trị nhập vào không hợp lệ!", MsgBoxStyle.Critical, "Thông báo !")
    End Sub


    ''' <summary>
    ''' PT1 and PT2 span the bar and PT3 and PT4 span its distribution. The function returns the
    ''' ObjectId produced by InsertSteel.
    ''' </summary>
    Public Function DRAW_Thep_Duoi_Moc(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, Optional ByVal stname As String = "*") As ObjectId

        Dim tCODE As String
        Dim tFi As Integer
        Dim tA As Integer
        Dim tQuantity As Integer

        tFi = SYS_Work_Log.B_FI
        tA = SYS_Work_Log.C_A

        tCODE = CREATE_NEW_OBJECT_CODE()

        Dim Buoc_Gia_SAN As Double
        Dim So_Luong_Gia_SAN As Integer
        Buoc_Gia_SAN = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        ' CInt rounds to the nearest integer, with halves going to the even neighbour. For
        ' example, a 1000 span with spacing 150 gives 1000/150 + 1 ≈ 7.67, which rounds to 8 bars,
        ' while a 900 span gives exactly 7.
        So_Luong_Gia_SAN = CInt(Buoc_Gia_SAN / tA + 1)
        tQuantity = So_Luong_Gia_SAN

        Dim tBar_Len As Integer
        tBar_Len = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - 2 * SYS_SLAB_Ao


        Dim Goc_XY As Double
        Goc_XY = Goc_Doan_Thang_by_Point(PT1, PT2)

        'Kiem tra neu vi tri thep nam phia duoi thi dao nguoc chieu

        If Goc_XY >= PI / 2 Or Goc_XY < -PI / 2 Then
            ' A direction pointing into the left half-plane is passed to Trao_Doi_Gia_Tri_SAN, and
            ' the angle is then recomputed from the points. The recompute matters because later
            ' offsets depend on the final PT1 and PT2.
            Trao_Doi_Gia_Tri_SAN(PT1, PT2)
            Goc_XY = Goc_Doan_Thang_by_Point(PT1, PT2)
        End If

        Dim Xbd As Double
        Dim Ybd As Double
        'Diem2
        Dim Xkt As Double
        Dim Ykt As Double

        Xbd = PT1.X + SYS_Draw_Scale_SAN_SAN * Cos(Goc_XY)
        Ybd = PT1.Y + SYS_Draw_Scale_SAN_SAN * Sin(Goc_XY)
        Xkt = PT2.X - SYS_Draw_Scale_SAN_SAN * Cos(Goc_XY)
        Ykt = PT2.Y - SYS_Draw_Scale_SAN_SAN * Sin(Goc_XY)

        Dim Xo As Double
        Dim Yo As Double
        Xo = (Xbd / 2 + Xkt / 2)
        Yo = (Ybd / 2 + Ykt / 2)

        Select Case SYS_Work_Log.G_PHUONG
            Case 1
                Xbd = PT1.X + SYS_Draw_Scale_SAN_SAN
                Xkt = PT2.X - SYS_Draw_Scale_SAN_SAN
                Xo = (Xbd / 2 + Xkt / 2)
                Ybd = PT1.Y
                Ykt = Ybd
                Yo = Ybd
                ' For an X-direction bar, the count uses only the Y extent of the distribution
                ' line and the length uses only the X extent of the bar.
                So_Luong_Gia_SAN = CInt(Math.Abs(PT3.Y - PT4.Y) / tA + 1)
                tQuantity = So_Luong_Gia_SAN
                tBar_Len = Math.Abs(PT2.X - PT1.X) - 2 * SYS_SLAB_Ao
            Case 2
                Xbd = PT1.X
                Xkt = Xbd
                Xo = Xbd
                Ybd = Math.Min(PT1.Y, PT2.Y) + SYS_Draw_Scale_SAN_SAN
                Ykt = Math.Max(PT1.Y, PT2.Y) - SYS_Draw_Scale_SAN_SAN
                ' For a Y-direction bar, the X extent of the distribution line sets the count.
                So_Luong_Gia_SAN = CInt(Math.Abs(PT3.X - PT4.X) / tA + 1)
                tQuantity = So_Luong_Gia_SAN
                tBar_Len = Math.Abs(PT1.Y - PT2.Y) - 2 * SYS_SLAB_Ao
            Case Else
                'Thanh dung cua TH truoc
        End Select

        ' PT2 is snapped to PT1's Y for direction 1 or PT1's X for direction 2, making the bar
        ' exactly horizontal or vertical whatever the second pick was. Any other direction keeps
        ' the slanted segment.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, PT1.Z)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, PT1.Z)

        ' The cover here is read from SYS_Config_SAN.D_Lop_norlazo_ve, not from SYS_SLAB_Ao.
        ' CONFIG_Load sets both, from the file or from the defaults.
        Dim l1 As New Line(Polar(PT1, PT2, SYS_Config_SAN.D_Lop_norlazo_ve), Polar(PT2, PT1, SYS_Config_SAN.D_Lop_norlazo_ve))
        ' The distribution line is passed through unchanged. Only the bar line is trimmed for
        ' cover.
        Dim l2 As New Line(PT3, PT4)
        ' The label joins diameter, symbol and spacing. With 8, "a" and 150 it gives "8a150". The
        ' length string is the trimmed line length with at most two decimals.
        Return Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(l1, "", (tFi.ToString & SYS_A_Symbol & tA), l1.Length.ToString("0.##"), l2, "", False, 0, stname)

    End Function

    ''' <summary>
    ''' This draws the full hooked-bar symbol as one polyline, plus a diameter label and a "?" mark
    ''' inside a circle, all tagged with tCODE. Every offset is a multiple of
    ''' SYS_Draw_Scale_SAN_SAN.
    ''' </summary>
    Public Sub DRAW_Thep_Duoi_Moc_Ex(ByVal tX1 As Double, ByVal tY1 As Double, ByVal tX2 As Double, ByVal tY2 As Double, ByVal Xo As Double, ByVal Yo As Double, ByVal Fi As Integer, ByVal tA As Integer, ByVal Quantity As Integer, ByVal L1 As Double, ByVal tCODE As String, ByVal Type_ID As Integer)
        Dim strExtenddata As String
        ' The extended-data layout is CODE!Fi@A#Quantity$L1. For example, Fi 8, spacing 150,
        ' quantity 7 and L1 1200 give the code followed by "!8@150#7$1200".
        strExtenddata = tCODE & "!" & CStr(Fi) & "@" & CStr(tA) & "#" & CStr(Quantity) & "$" & CStr(L1)

        ' Atan2 returns an angle in (−π, π], and every following offset is measured from it.
        Dim Goc_XY As Double = Math.Atan2(tY2 - tY1, tX2 - tX1)

        Dim al_PLine_CSJ As New ArrayList

        Dim Xp As Double
        Dim Yp As Double
        Dim Xt As Double
        Dim Yt As Double

        'Buoc 1: Ve duong ke chi phia tren
        'Diem 1 - P
        Xp = tX1 + 1.677 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + 63 / 180 * PI)
        ' The start-side points are polar offsets from (tX1, tY1) at fixed angles relative to the
        ' bar: 63°, 80°, 90°, 45° and 0°.
        Yp = tY1 + 1.677 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + 63 / 180 * PI)
        'Diem 2 - T
        Xt = Xp + 2 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY)
        ' Point T lies 2 scale units along the bar from P, forming the short leg at the start.
        Yt = Yp + 2 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY)

        Dim Xp3 As Double
        Dim Yp3 As Double
        'Buoc 2: Ve Doan day noi 2 diem
        'Diem 1 - P
        Xp3 = tX1 + 1.2988 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + 80 / 180 * PI)
        Yp3 = tY1 + 1.2988 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + 80 / 180 * PI)

        'Buoc 6: Ve doan thi chi phia duoi
        'Diem 5 - P
        Dim Xp4 As Double
        Dim Yp4 As Double
        Xp4 = tX1 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI / 2)
        Yp4 = tY1 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI / 2)

        'Buoc 7: Ve giua doan mui ten
        'Diem 6 - P
        Dim Xp5 As Double
        Dim Yp5 As Double
        Xp5 = tX1 + 0.3106 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI / 4)
        Yp5 = tY1 + 0.3106 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI / 4)

        'Diem 7 - P
        Dim Xp6 As Double
        Dim Yp6 As Double
        Xp6 = tX1 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY)
        Yp6 = tY1 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY)

        'Buoc 8: : tuong tu nhu tren thi ve phan bo mui ten mom phia ben canh 
        'Diem 8 - T
        Dim Xt4 As Double
        Dim Yt4 As Double
        Xt4 = tX2 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI)
        Yt4 = tY2 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI)

        'Buoc 9: ve phan dau se noi ket phan duoi cua mui ten - mui ten se khong duoc khep kin
        'Diem 9 - P
        Dim Xt5 As Double
        Dim Yt5 As Double
        ' The end-side angles mirror the start-side ones across the bar's normal: 135° for 45°,
        ' 180° for 0°, 100° for 80°, and 90° unchanged.
        Xt5 = tX2 + 0.3106 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + 3 * PI / 4)
        Yt5 = tY2 + 0.3106 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + 3 * PI / 4)

        'Buoc 10: ve phan mui ten phia tren tiep tuc noi len diem nay
        'Diem 10-T
        Dim Xt6 As Double
        Dim Yt6 As Double
        Xt6 = tX2 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI / 2)
        Yt6 = tY2 + SYS_TextStyle_Width_Factor * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI / 2)

        'Buoc 11: se ve bat dau doan thang chi kich thuoc phan thep do,, ben phan duoi mui tren thi
        'cho no hon, de can chinh cho vien ve
        'Diem 11 - T
        Dim Xt7 As Double
        Dim Yt7 As Double
        Xt7 = tX2 + 1.2988 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + 100 / 180 * PI)
        Yt7 = tY2 + 1.2988 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + 100 / 180 * PI)

        'Buoc 12:
        'Diem12-T
        Dim Xt8 As Double
        Dim Yt8 As Double
        ' 2.0420352248333655 rad is 117°, the mirror of the 63° used for the start point.
        Xt8 = tX2 + 1.677 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + 2.0420352248333655)
        Yt8 = tY2 + 1.677 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + 2.0420352248333655)

        'Diem13-R
        Dim Xt9 As Double
        Dim Yt9 As Double
        ' This last point runs 2 scale units back along the bar, mirroring the start leg at the
        ' other end.
        Xt9 = Xt8 + 2 * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI)
        Yt9 = Yt8 + 2 * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI)

        ' The order of the points fixes the polyline path: start leg, start hook, then end hook
        ' and end leg.
        al_PLine_CSJ.Add(New Point2d(Xt, Yt))
        al_PLine_CSJ.Add(New Point2d(Xp, Yp))
        al_PLine_CSJ.Add(New Point2d(Xp3, Yp3))
        al_PLine_CSJ.Add(New Point2d(Xp4, Yp4))
        al_PLine_CSJ.Add(New Point2d(Xp5, Yp5))
        al_PLine_CSJ.Add(New Point2d(Xp6, Yp6))
        al_PLine_CSJ.Add(New Point2d(Xt4, Yt4))
        al_PLine_CSJ.Add(New Point2d(Xt5, Yt5))
        al_PLine_CSJ.Add(New Point2d(Xt6, Yt6))
        al_PLine_CSJ.Add(New Point2d(Xt7, Yt7))
        al_PLine_CSJ.Add(New Point2d(Xt8, Yt8))
        al_PLine_CSJ.Add(New Point2d(Xt9, Yt9))

        'Vẽ xong phần nối chồng thì ta vẽ tiếp phần chi tiết 
        Add_PLine_SAN_with_XData(al_PLine_CSJ, SYS_L_VTS_STEEL_BOTTOM, strExtenddata, Type_ID)


        ' The diameter text sits one scale unit to the left of the midpoint. The "?" text and its
        ' circle share a centre one text height to the right, with the circle radius equal to the
        ' scaled text height, so the mark sits inside the ring.
        Add_Text_THEP_with_XData(Xo + SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY + PI / 2), Yo + SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY + PI / 2), "%%C" & CStr(Fi) & SYS_A_Symbol & CStr(tA), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Goc_XY, tCODE)

        'Vẽ những chữ số thép duới dạng ? và nó hiển thị cho đến khi ta chỉnh chúng
        Add_Text_SOTHEP_with_XData(Xo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY - PI / 2), Yo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY - PI / 2), "?", SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, Goc_XY, tCODE)
        'Vẽ thành cái vòng tròn để tạo ra nơi xác minh số thép dứoi dạng ?
        Add_Circle_SOTHEP_with_XDATA(Xo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Cos(Goc_XY - PI / 2), Yo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Sin(Goc_XY - PI / 2), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, tCODE)


    End Sub

    ''' <summary>
    ''' This follows the same steps as DRAW_Thep_Duoi_Moc. The only differences are the length text,
    ''' which is fixed at "0.0", and the block name "THEP-LOAI 2".
    ''' </summary>
    Public Function DRAW_Thep_Duoi_Thang_Loai_1(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, Optional ByVal stname As String = "*") As ObjectId

        Dim tCODE As String
        Dim tFi As Integer
        Dim tA As Integer
        Dim tQuantity As Integer

        tFi = SYS_Work_Log.B_FI
        tA = SYS_Work_Log.C_A

        tCODE = CREATE_NEW_OBJECT_CODE()

        Dim Buoc_Gia_SAN As Double
        Dim So_Luong_Gia_SAN As Integer
        Buoc_Gia_SAN = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        So_Luong_Gia_SAN = CInt(Buoc_Gia_SAN / tA + 1)
        tQuantity = So_Luong_Gia_SAN

        Dim tBar_Len As Integer
        tBar_Len = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - 2 * SYS_SLAB_Ao


        Dim Goc_XY As Double
        Goc_XY = Goc_Doan_Thang_by_Point(PT1, PT2)

        'Kiem tra neu vi tri thep nam phia duoi thi dao nguoc chieu

        If Goc_XY >= PI / 2 Or Goc_XY < -PI / 2 Then
            ' As in DRAW_Thep_Duoi_Moc, the angle is recomputed after the call so the
            ' left-pointing case is handled before any offsets are used.
            Trao_Doi_Gia_Tri_SAN(PT1, PT2)
            Goc_XY = Goc_Doan_Thang_by_Point(PT1, PT2)
        End If

        Dim Xbd As Double
        Dim Ybd As Double
        'Diem2
        Dim Xkt As Double
        Dim Ykt As Double

        Xbd = PT1.X + SYS_Draw_Scale_SAN_SAN * Cos(Goc_XY)
        Ybd = PT1.Y + SYS_Draw_Scale_SAN_SAN * Sin(Goc_XY)
        Xkt = PT2.X - SYS_Draw_Scale_SAN_SAN * Cos(Goc_XY)
        Ykt = PT2.Y - SYS_Draw_Scale_SAN_SAN * Sin(Goc_XY)

        Dim Xo As Double
        Dim Yo As Double
        Xo = (Xbd / 2 + Xkt / 2)
        Yo = (Ybd / 2 + Ykt / 2)

        Select Case SYS_Work_Log.G_PHUONG
            Case 1
                Xbd = PT1.X + SYS_Draw_Scale_SAN_SAN
                Xkt = PT2.X - SYS_Draw_Scale_SAN_SAN
                Xo = (Xbd / 2 + Xkt / 2)
                Ybd = PT1.Y
                Ykt = Ybd
                Yo = Ybd
                So_Luong_Gia_SAN = CInt(Math.Abs(PT3.Y - PT4.Y) / tA + 1)
                tQuantity = So_Luong_Gia_SAN
                tBar_Len = Math.Abs(PT2.X - PT1.X) - 2 * SYS_SLAB_Ao
            Case 2
                Xbd = PT1.X
                Xkt = Xbd
                Xo = Xbd
                Ybd = Math.Min(PT1.Y, PT2.Y) + SYS_Draw_Scale_SAN_SAN
                Ykt = Math.Max(PT1.Y, PT2.Y) - SYS_Draw_Scale_SAN_SAN
                So_Luong_Gia_SAN = CInt(Math.Abs(PT3.X - PT4.X) / tA + 1)
                tQuantity = So_Luong_Gia_SAN
                tBar_Len = Math.Abs(PT1.Y - PT2.Y) - 2 * SYS_SLAB_Ao
            Case Else
                'Thanh dung cua TH truoc
        End Select

        ' Snapping keeps Z from PT1, unlike DRAW_Thep_Duoi_Thang_Loai_2, which uses Z 0.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, PT1.Z)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, PT1.Z)

        Dim l1 As New Line(Polar(PT1, PT2, SYS_Config_SAN.D_Lop_norlazo_ve), Polar(PT2, PT1, SYS_Config_SAN.D_Lop_norlazo_ve))

        Dim l2 As New Line(PT3, PT4)
        Dim ID As ObjectId
        ' The returned ObjectId is kept and passed back to the caller.
        ID = Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(l1, "", (tFi.ToString & SYS_A_Symbol & tA), "0.0", l2, "THEP-LOAI 2", False, 0, stname)

        Return ID

    End Function

    ''' <summary>
    ''' Bar_Len is the length by which the bar runs past PT2 along the PT1→PT2 direction. Nothing is
    ''' returned.
    ''' </summary>
    Public Sub DRAW_Thep_Duoi_Thang_Loai_2(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, ByVal Bar_Len As Double)

        'Goi bien toan cuc pay PT voi truong hop so sang vay thoi
        Dim tFi As Integer
        Dim tA As Integer
        Dim tQuantity As Integer
        Dim tCODE As String
        tFi = SYS_Work_Log.B_FI
        tA = SYS_Work_Log.C_A
        tCODE = CREATE_NEW_OBJECT_CODE()
        Dim S_Buoc_Tinh_Gia_SAN As Double
        'so buoc se bang so luong thanh
        S_Buoc_Tinh_Gia_SAN = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        ' The bar count comes from the PT3–PT4 span, using the same rounding rule as the other
        ' routines.
        tQuantity = CInt(S_Buoc_Tinh_Gia_SAN / tA + 1)


        ' The snap is applied before the angle is measured, so directions 1 and 2 yield angles of
        ' 0 or ±π, or ±π/2.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, 0)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, 0)

        Dim tBar_Len As Integer = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - SYS_SLAB_Ao + Bar_Len

        Dim SIGN_Goc_Sang As Double
        SIGN_Goc_Sang = Goc_Doan_Thang_by_Point(PT1, PT2)

        'tim toa do diem dau tien cua net gach(thuong la mui ten)
        Dim X1 As Double
        Dim Y1 As Double
        X1 = PT1.X + SYS_Draw_Scale_SAN_SAN * Cos(SIGN_Goc_Sang)
        ' The drawn bar starts one scale unit inside PT1 along the bar direction.
        Y1 = PT1.Y + SYS_Draw_Scale_SAN_SAN * Sin(SIGN_Goc_Sang)

        Dim X2 As Double
        Dim Y2 As Double
        'toa do goc khi moi ve
        X2 = PT2.X + Bar_Len * Cos(SIGN_Goc_Sang)
        ' The bar end is PT2 pushed forward by Bar_Len.
        Y2 = PT2.Y + Bar_Len * Sin(SIGN_Goc_Sang)

        Dim Xo As Double
        Dim Yo As Double

        Xo = PT2.X + Bar_Len * Cos(SIGN_Goc_Sang) / 2
        Yo = PT2.Y + Bar_Len * Sin(SIGN_Goc_Sang) / 2

        Dim test_Goc_Sang As Double
        ' The angle is normalized before the dimension offset is taken, so the normal always
        ' points into the upper half-plane. A bar at angle π becomes 0, and its dimension goes
        ' above rather than below.
        test_Goc_Sang = Xoay_Goc_Ve_Chuan_Quy_Uoc(SIGN_Goc_Sang)

        Dim X3 As Double
        Dim Y3 As Double
        ' The measured segment starts 3 scale units off PT2 along that normal and runs Bar_Len
        ' parallel to the bar. The dimension line sits 6 units off.
        X3 = PT2.X + 3 * SYS_Draw_Scale_SAN_SAN * Math.Cos(test_Goc_Sang + PI / 2)
        Y3 = PT2.Y + 3 * SYS_Draw_Scale_SAN_SAN * Math.Sin(test_Goc_Sang + PI / 2)


        Dim X4 As Double
        Dim Y4 As Double
        X4 = X3 + Bar_Len * Cos(SIGN_Goc_Sang)
        Y4 = Y3 + Bar_Len * Sin(SIGN_Goc_Sang)

        Dim X5 As Double
        Dim Y5 As Double
        X5 = PT2.X + 6 * SYS_Draw_Scale_SAN_SAN * Math.Cos(test_Goc_Sang + PI / 2)
        Y5 = PT2.Y + 6 * SYS_Draw_Scale_SAN_SAN * Math.Sin(test_Goc_Sang + PI / 2)
        Add_Dim_XY(X3, Y3, X4, Y4, X5, Y5)

        Dim l1 As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
        Dim l2 As New Line(PT3, PT4)

        ' The length text is L1 and L3 joined by "|". For example, 150 and 150 give "150|150". The
        ' ObjectId from InsertSteel is not kept.
        Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(l1, "", (tFi.ToString & SYS_A_Symbol & tA), SYS_Work_Log.E_L1.ToString("0.##") & "|" & SYS_Work_Log.F_L3.ToString("0.##"), l2, "THEP-LOAI 2", False, 0, "*")
    End Sub

End Module
