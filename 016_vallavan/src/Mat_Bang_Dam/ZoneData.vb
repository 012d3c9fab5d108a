Imports System.ComponentModel
Imports System.Globalization
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
''' <summary>
''' Thông số vùng giáo (palette Cài đặt giáo) và chuỗi XData "DNA" gắn lên pline sàn, tim dầm và block giáo.
''' Chuỗi: 0 loại giáo (1 Ringlock, 0 Nêm); 1 cao tầng; 2 dày sàn / cao dầm; 3 dày ván; 4 cao xà gồ chính;
''' 5 cao xà gồ phụ; 6 khoảng cách xà gồ phụ; 7 số xà gồ chính (ô chọn loại + 1); 8 đầu kích L1; 9 tự động xếp giáo;
''' 10..14 N1..N5; 15 số giằng ngang; 16 số giằng chéo; từ 17 các giá trị thêm (rộng dầm, dài xà gồ chính).
''' </summary>
Public Class ZoneData
    Implements INotifyPropertyChanged

    Public Const SanNemXDataRegAppName As String = "ZW_SAN_NEM"
    Public Const DamNemXDataRegAppName As String = "ZW_DAM_NEM"
    Public Const SanRinglockXDataRegAppName As String = "ZR_SAN_RINGLOCK"
    Public Const DamRinglockXDataRegAppName As String = "ZR_DAM_RINGLOCK"
    Public Const HoleXDataRegAppName As String = "ZW_HOLE"
    Public Const BeamScaffoldXDataRegAppName As String = "ZW_TIM_DAM"
    ''' <summary>Khe hở tối đa cho kích (đầu + chân) khi tự xếp giáo.</summary>
    Public Const MaxJackGap As Double = 700

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _type As ScaffoldType = ScaffoldType.Ringlock
    Private _n1 As Integer

    Public Property CurrentScaffoldType As ScaffoldType
        Get
            Return _type
        End Get
        Set(value As ScaffoldType)
            _type = value
            OnChanged("CurrentScaffoldType")
        End Set
    End Property
    Public Property CaoTang As Double = 3300
    Public Property HSanDam As Double = 150
    Public Property DayVan As Double = 18
    Public Property CaoXGChinh As Double = 100
    Public Property CaoXGPhu As Double = 50
    Public Property DauKich_L1 As Double = 250
    Public Property IsAutoStack As Boolean = True
    ''' <summary>Giáo 3.0m chỉ có ở giáo Nêm: với Ringlock N1 luôn là 0.</summary>
    Public Property N1 As Integer
        Get
            Return _n1
        End Get
        Set(value As Integer)
            _n1 = If(_type = ScaffoldType.Ringlock, 0, value)
            OnChanged("N1")
        End Set
    End Property
    Public Property N2 As Integer = 1
    Public Property N3 As Integer
    Public Property N4 As Integer
    Public Property N5 As Integer
    Public Property SoGiangNgang As Integer
    Public Property SoGiangCheo As Integer
    Public Property KhoangCachBien As Double = 400

    Private Sub OnChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>Chuỗi XData của vùng với dày sàn (cao dầm), khoảng cách và loại xà gồ đã cho; extra nối vào cuối.</summary>
    Public Function BuildXDataString(hSanDam As Double, kcXgPhu As Double, loaiXgChinh As Integer, Optional extra As String() = Nothing) As String
        Dim vals As New List(Of String) From {
            If(_type = ScaffoldType.Ringlock, "1", "0"), Num(CaoTang), Num(hSanDam), Num(DayVan), Num(CaoXGChinh), Num(CaoXGPhu),
            Num(kcXgPhu), If(loaiXgChinh > -1, loaiXgChinh + 1, 1).ToString(), Num(DauKich_L1), If(IsAutoStack, "1", "0"),
            N1.ToString(), N2.ToString(), N3.ToString(), N4.ToString(), N5.ToString(), SoGiangNgang.ToString(), SoGiangCheo.ToString()}
        If extra IsNot Nothing Then vals.AddRange(extra)
        Return String.Join(";", vals)
    End Function

    Private Shared Function Num(d As Double) As String
        Return d.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Vùng đọc lại từ chuỗi XData; Nothing khi chuỗi trống hoặc thiếu trường.</summary>
    Public Shared Function ParseXDataDNA(s As String) As ZoneData
        If String.IsNullOrEmpty(s) Then Return Nothing
        Dim p = s.Split(";"c)
        If p.Length < 17 Then Return Nothing
        Dim d = Function(i As Integer) As Double
                    Dim v As Double
                    Double.TryParse(p(i), NumberStyles.Float, CultureInfo.InvariantCulture, v)
                    Return v
                End Function
        Dim z As New ZoneData With {
            .CurrentScaffoldType = If(p(0).Trim() = "1", ScaffoldType.Ringlock, ScaffoldType.Wedge),
            .CaoTang = d(1), .HSanDam = d(2), .DayVan = d(3), .CaoXGChinh = d(4), .CaoXGPhu = d(5), .DauKich_L1 = d(8),
            .IsAutoStack = d(9) <> 0}
        z.N1 = CInt(d(10)) : z.N2 = CInt(d(11)) : z.N3 = CInt(d(12)) : z.N4 = CInt(d(13)) : z.N5 = CInt(d(14))
        z.SoGiangNgang = CInt(d(15)) : z.SoGiangCheo = CInt(d(16))
        Return z
    End Function

    ''' <summary>Các số trong chuỗi như "1200x900x600", "600-1200" hay "6000, 4000; 3000" (bỏ qua phần không phải số).</summary>
    Public Shared Function ParseArray(s As String) As List(Of Double)
        Dim lst As New List(Of Double)
        If String.IsNullOrEmpty(s) Then Return lst
        For Each t In s.Split(New Char() {";"c, ","c, " "c, "/"c, "x"c, "X"c, "+"c, "-"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim v As Double
            If Double.TryParse(t.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then lst.Add(v)
        Next
        Return lst
    End Function

    ' ---------------- XData ----------------
    ''' <summary>Gắn (thay) chuỗi thông số dưới tên ứng dụng app.</summary>
    Public Shared Sub AttachParamXData(ent As Entity, tr As Transaction, db As Database, app As String, s As String)
        Shop_Tuong.WallEngine.EnsureRegApp(db, tr, app)
        If Not ent.IsWriteEnabled Then ent.UpgradeOpen()
        ent.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, app),
                                     New TypedValue(DxfCode.ExtendedDataAsciiString, If(s, "")))
    End Sub

    ''' <summary>Chuỗi thông số dưới tên app, Nothing khi đối tượng không có.</summary>
    Public Shared Function ReadParamXData(ent As Entity, app As String) As String
        If ent Is Nothing Then Return Nothing
        Dim rb = ent.GetXDataForApplication(app)
        If rb Is Nothing Then Return Nothing
        For Each tv As TypedValue In rb.AsArray()
            If tv.TypeCode = DxfCode.ExtendedDataAsciiString Then Return CStr(tv.Value)
        Next
        Return Nothing
    End Function

    Public Shared Sub AttachHoleXData(ent As Entity, tr As Transaction, db As Database)
        AttachParamXData(ent, tr, db, HoleXDataRegAppName, "HOLE")
    End Sub
    Public Shared Function HasHoleXData(ent As Entity) As Boolean
        Return ReadParamXData(ent, HoleXDataRegAppName) IsNot Nothing
    End Function
    Public Shared Sub AttachBeamScaffoldXData(ent As Entity, tr As Transaction, db As Database)
        AttachParamXData(ent, tr, db, BeamScaffoldXDataRegAppName, "TIMDAM")
    End Sub
    Public Shared Function HasBeamScaffoldXData(ent As Entity) As Boolean
        Return ReadParamXData(ent, BeamScaffoldXDataRegAppName) IsNot Nothing
    End Function

    ' ---------------- Tự xếp giáo ----------------
    ''' <summary>Giáo Ringlock (2500..500) xếp dưới xà gồ: chiều cao thông thủy = cao tầng - dày sàn - ván - xà gồ phụ - xà gồ chính.</summary>
    Public Shared Function ComputeAutoStackRinglock(caoTang As Double, hSan As Double, dayVan As Double, caoXgPhu As Double, caoXgChinh As Double) As List(Of Double)
        Return ComputeAutoStack(caoTang - hSan - dayVan - caoXgPhu - caoXgChinh, {2500.0, 2000.0, 1500.0, 1000.0, 500.0})
    End Function
    Public Shared Function ComputeAutoStackWedge(caoTang As Double, hSan As Double, dayVan As Double, caoXgPhu As Double, caoXgChinh As Double) As List(Of Double)
        Return ComputeAutoStack(caoTang - hSan - dayVan - caoXgPhu - caoXgChinh, {3000.0, 2500.0, 2000.0, 1500.0, 1000.0})
    End Function

    ''' <summary>
    ''' Tổ hợp cây giáo (từ lớn đến nhỏ, dưới lên trên) có tổng không vượt chiều cao thông thủy, với khe cho kích
    ''' dưới MaxJackGap và ít cây nhất (khe nhỏ hơn khi bằng nhau); không có thì lấy tổ hợp có khe nhỏ nhất.
    ''' </summary>
    Public Shared Function ComputeAutoStack(hReq As Double, sizes As Double()) As List(Of Double)
        Dim best As List(Of Double) = Nothing
        Dim cur As New List(Of Double)
        Dim better = Function(a As List(Of Double), b As List(Of Double)) As Boolean
                         If b Is Nothing Then Return True
                         Dim ga = hReq - a.Sum(), gb = hReq - b.Sum()
                         Dim okA = ga < MaxJackGap, okB = gb < MaxJackGap
                         If okA <> okB Then Return okA
                         If okA AndAlso a.Count <> b.Count Then Return a.Count < b.Count
                         Return ga < gb
                     End Function
        Dim search As Action(Of Integer, Double) = Nothing
        search = Sub(start As Integer, left As Double)
                     If better(cur, best) Then best = New List(Of Double)(cur)
                     If hReq - best.Sum() < MaxJackGap AndAlso cur.Count >= best.Count Then Return
                     For i = start To sizes.Length - 1
                         If sizes(i) <= left Then
                             cur.Add(sizes(i))
                             search(i, left - sizes(i))
                             cur.RemoveAt(cur.Count - 1)
                         End If
                     Next
                 End Sub
        If hReq > 0 Then search(0, hReq)
        Return If(best, New List(Of Double))
    End Function
End Class
End Namespace
