Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Globalization
Imports vallavan.Mat_Bang_Dam
Public Module SaveQtoXdata3D
    ' ==========================================================================================
    ' SCRIPT THU THẬP VÀ LƯU TRỮ KHỐI LƯỢNG (QUANTITY TAKEOFF) VÀO XDATA CỦA SOLID3D
    ' Tích hợp tự động khi tạo mới Cột, Dầm, Sàn, Tường, Cửa.
    ' ==========================================================================================

    ''' <summary>
    ''' Xuất Khối lượng Cột vào Xdata (Form 4)
    ''' </summary>
    Public Sub WriteQto_Column(solid As Solid3d, col As ColumnInfor)
        ' Missing solid or column writes nothing, and no Xdata is added.
        If solid Is Nothing OrElse col Is Nothing Then Return
        
        ' The Circle flag is stored as 1 or 0, not True/False.
        Dim circleInt As Integer = If(col.Circle, 1, 0)
        ' The ChuVi slot takes the curve's Area when a curve exists, otherwise B*H, e.g. B=0.3,
        ' H=0.4 gives 0.12.
        Dim perimeter As Double = If(col.Curve IsNot Nothing, col.Curve.Area, col.B * col.H) ' Dùng chung Area chứa giá trị

        ' column|b|h|He|Circle|ChuVi
        Dim qtoValue As String = $"{col.B}|{col.H}|{col.Height}|{circleInt}|{Math.Round(perimeter, 2)}"
        ' Fields are '|'-separated and positional, so their order must stay matched to whatever
        ' reads this tag. Numbers use the current culture's decimal separator.
        QtoXdataConsts.WriteQtoXdata(solid, "column", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Dầm sau Gối rung và Trim (trả về Length đã Trim)
    ''' </summary>
    Public Sub WriteQto_Beam(solid As Solid3d, beam As Mat_Bang_Dam.BeamInfor, length As Double)
        If solid Is Nothing OrElse beam Is Nothing Then Return
        
        ' beam|b|h|length|bamThanh
        Dim qtoValue As String = $"{beam.B}|{beam.H}|{Math.Round(length, 2)}|{beam.Thick}"
        QtoXdataConsts.WriteQtoXdata(solid, "beam", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Sàn (Form 5)
    ''' </summary>
    Public Sub WriteQto_Floor(solid As Solid3d, area As Double, thick As Double, chuVi As Double)
        If solid Is Nothing Then Return
        ' floor|area|thickness|chuVi
        Dim qtoValue As String = $"{Math.Round(area, 2)}|{Math.Round(thick, 2)}|{Math.Round(chuVi, 2)}"
        QtoXdataConsts.WriteQtoXdata(solid, "floor", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Tường (Form 8)
    ''' </summary>
    Public Sub WriteQto_Wall(solid As Solid3d, dai As Double, cao As Double, t As Double, doorArea As Double)
        If solid Is Nothing Then Return
        ' wall|L|H|Thickness|DoorArea
        Dim qtoValue As String = $"{Math.Round(dai, 4)}|{Math.Round(cao, 4)}|{Math.Round(t, 4)}|{Math.Round(doorArea, 4)}"
        QtoXdataConsts.WriteQtoXdata(solid, "wall", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Cửa (Form 9)
    ''' </summary>
    Public Sub WriteQto_Door(solid As Solid3d, dai As Double, cao As Double, isDoor As Boolean)
        If solid Is Nothing Then Return
        ' Doors and windows share the same L|H layout and differ only in the tag.
        Dim typeTag As String = If(isDoor, "door", "window")
        ' door|L|H
        Dim qtoValue As String = $"{Math.Round(dai, 4)}|{Math.Round(cao, 4)}"
        QtoXdataConsts.WriteQtoXdata(solid, typeTag, qtoValue)
    End Sub

    ' --- KẾT CẤU MÓNG ---

    ''' <summary>
    ''' Xuất Khối lượng Móng Đôn (Form 11)
    ''' </summary>
    Public Sub WriteQto_MongDon(solid As Solid3d, Xm As Double, Ym As Double, Hdm As Double, Hcm As Double, Hcom As Double, Xccot As Double, Yccot As Double, SLMong As Double)
        If solid Is Nothing Then Return
        ' Only this writer formats with the invariant culture, so its decimal point is always '.'
        ' whatever the machine's culture.
        Dim c As CultureInfo = CultureInfo.InvariantCulture
        ' Định dạng: foundation|Long|Width|ThickBe|SideHeight|ColumnOffH|ColumnOffY|Qty
        Dim qtoValue As String = $"{Math.Round(Xm, 4).ToString(c)}|{Math.Round(Ym, 4).ToString(c)}|{Math.Round(Hdm, 4).ToString(c)}|{Math.Round(Hcm, 4).ToString(c)}|{Math.Round(Hcom, 4).ToString(c)}|{Math.Round(Xccot, 4).ToString(c)}|{Math.Round(Yccot, 4).ToString(c)}|{Math.Round(SLMong, 0).ToString(c)}"
        QtoXdataConsts.WriteQtoXdata(solid, "foundation", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Móng Cọc (Form 12)
    ''' </summary>
    Public Sub WriteQto_MongCoc(solid As Solid3d, Lx As Double, Ly As Double, H As Double, Hcm As Double, Cx As Double, Cy As Double, SoCanh As Double, vx As Double, vy As Double, SLMong As Double)
        If solid Is Nothing Then Return
        ' Định dạng: pilecap|Lx|Ly|H|HoManhCoc|Cx|Cy|soCanhCoc|Vx|Vy|Qty
        Dim qtoValue As String = $"{Math.Round(Lx, 4)}|{Math.Round(Ly, 4)}|{Math.Round(H, 4)}|{Math.Round(Hcm, 4)}|{Math.Round(Cx, 4)}|{Math.Round(Cy, 4)}|{Math.Round(SoCanh, 0)}|{Math.Round(vx, 4)}|{Math.Round(vy, 4)}|{Math.Round(SLMong, 0)}"
        QtoXdataConsts.WriteQtoXdata(solid, "pilecap", qtoValue)
    End Sub

    ''' <summary>
    ''' Xuất Khối lượng Móng Băng (Form 13)
    ''' </summary>
    Public Sub WriteQto_MongBang(solid As Solid3d, L As Double, B1 As Double, H1 As Double, H2 As Double, Hcm As Double, Cx As Double, Cy As Double, SLcc As Double, SLMong As Double)
        If solid Is Nothing Then Return
        ' Định dạng: stripfound|Lx|Ly|H|H2|HoManhCoc|Cx|Cy|soCoc|Qty
        Dim qtoValue As String = $"{Math.Round(L, 4)}|{Math.Round(B1, 4)}|{Math.Round(H1, 4)}|{Math.Round(H2, 4)}|{Math.Round(Hcm, 4)}|{Math.Round(Cx, 4)}|{Math.Round(Cy, 4)}|{Math.Round(SLcc, 0)}|{Math.Round(SLMong, 0)}"
        QtoXdataConsts.WriteQtoXdata(solid, "stripfound", qtoValue)
    End Sub


    ''' <summary>
    ''' Xuất Khối lượng Móng Băng (Giằng móng Form 14)
    ''' </summary>
    Public Sub WriteQto_GiangMong(solid As Solid3d, L As Double, H1 As Double, B As Double, H2 As Double, B1 As Double, B2 As Double, LoaiGiang As Double, SL As Double)
        If solid Is Nothing Then Return
        ' Định dạng: gradebeam|L|H1|B|H2|B1|B2|LoaiGiang|SL
        Dim qtoValue As String = $"{Math.Round(L, 4)}|{Math.Round(H1, 4)}|{Math.Round(B, 4)}|{Math.Round(H2, 4)}|{Math.Round(B1, 4)}|{Math.Round(B2, 4)}|{Math.Round(LoaiGiang, 0)}|{Math.Round(SL, 0)}"
        QtoXdataConsts.WriteQtoXdata(solid, "gradebeam", qtoValue)
    End Sub
End Module
