Imports System.Globalization

Namespace Shop_Tuong
''' <summary>
''' Một cạnh của tường (mặt trái, mặt phải, mặt trên, mặt dưới) cùng dữ kiện trát.
''' </summary>
Public Class PlasterSide
    ''' <summary>"Khong" | "Trong" | "Ngoai"</summary>
    Public Property Mode As String = "Khong"

    ''' <summary>Độ dày lớp trát (mm).</summary>
    Public Property Thickness As Double = 15.0

    ''' <summary>Trát hết chiều cao tường hay trát từng đoạn.</summary>
    Public Property FullHeight As Boolean = True

    ''' <summary>Chiều cao trát (mm) — chỉ dùng khi FullHeight = False.</summary>
    Public Property Height As Double = 0.0

    Public Function CoTrat() As Boolean
        ' The comparison is case-sensitive, and any other value, including "Khong", means no
        ' plaster.
        Return Mode = "Trong" OrElse Mode = "Ngoai"
    End Function

    Public Function ChieuCaoTrat(wallHeight As Double) As Double
        ' Height is ignored when FullHeight is True.
        Return If(FullHeight, wallHeight, Height)
    End Function

    Public Function Clone() As PlasterSide
        Return New PlasterSide With {.Mode = Mode, .Thickness = Thickness, .FullHeight = FullHeight, .Height = Height}
    End Function

    Public Function ToToken() As String
        ' Mode is written as it stands, so it must hold no comma or pipe to read back into the
        ' same fields. For example, Mode "Trong" at 15 mm full height gives "Trong,15,1,0".
        Return Mode & "," & Thickness.ToString(CultureInfo.InvariantCulture) & "," & If(FullHeight, "1", "0") & "," & Height.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Shared Function FromToken(tok As String) As PlasterSide
        Dim r As New PlasterSide
        ' A Nothing token throws inside Split and is caught. Like a token with fewer than four
        ' fields, it yields a side with all defaults.
        Try
            Dim p = tok.Split(","c)
            If p.Length < 4 Then Return r
            r.Mode = p(0)
            r.Thickness = ParseD(p(1), 15.0)
            r.FullHeight = (p(2) = "1")
            r.Height = ParseD(p(3), 0.0)
        Catch : End Try
        Return r
    End Function

    Friend Shared Function ParseD(s As String, fallback As Double) As Double
        Dim v As Double
        ' Numbers are read with the invariant culture and "." as the decimal point. "1.5e3" gives
        ' 1500, while "15,5" fails and gives the fallback.
        If Double.TryParse(s, Globalization.NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return v
        Return fallback
    End Function
End Class

''' <summary>
''' Một ô cửa đặt ngay trên tường.
''' Lưu trên XData tường với tag "OP" (bản ghi: OP|Name|DistAlong|Width|SillHeight|DoorHeight|LoaiCua|Id|KyHieuCanh[|TamX|TamY|GocU]).
''' </summary>
Public Class WallOpening
    Public Const OP_TAG As String = "OP"

    Public Property Name As String = "D1"

    ''' <summary>Khoảng cách tâm cửa đến mép trái tường (mm).</summary>
    Public Property DistAlong As Double = 0.0

    ''' <summary>Bề rộng cửa (mm).</summary>
    Public Property Width As Double = 0.0

    ''' <summary>Chiều cao mép dưới cửa (mm).</summary>
    Public Property SillHeight As Double = 0.0

    ''' <summary>Chiều cao cửa (mm).</summary>
    Public Property DoorHeight As Double = 0.0

    ''' <summary>Loại cửa.</summary>
    Public Property LoaiCua As String = "D"

    ''' <summary>Mã cửa trên mặt tường. Rỗng khi dùng bản ghi cũ.</summary>
    Public Property Id As String = ""

    ''' <summary>Ký hiệu cánh, vd "L"/"R"/"S".</summary>
    Public Property KyHieuCanh As String = ""

    ''' <summary>Tâm cửa.</summary>
    Public Property TamX As Double = 0.0
    Public Property TamY As Double = 0.0

    ''' <summary>Góc quay của cửa (radian).</summary>
    Public Property GocU As Double = 0.0

    ''' <summary>True khi có tâm/hướng → được phép vẽ.</summary>
    Public Property CoViTri As Boolean = False

    ''' <summary>Nhãn tham chiếu: Id nếu có, nếu không thì "P" + DistAlong + "x" + Width.</summary>
    Public Function IdHieuLuc() As String
        If Id IsNot Nothing AndAlso Id.Length > 0 Then Return Id
        ' CInt rounds half to even, so DistAlong 1200.5 and Width 900 give "P1200x900". Values
        ' beyond the Integer range throw OverflowException.
        Return "P" & CInt(DistAlong) & "x" & CInt(Width)
    End Function

    Public Function Clone() As WallOpening
        Return New WallOpening With {.Name = Name, .DistAlong = DistAlong,
                                     .Width = Width, .SillHeight = SillHeight, .DoorHeight = DoorHeight,
                                     .LoaiCua = LoaiCua, .Id = Id, .KyHieuCanh = KyHieuCanh,
                                     .TamX = TamX, .TamY = TamY, .GocU = GocU, .CoViTri = CoViTri}
    End Function

    Public Function Serialize() As String
        ' IdHieuLuc is written instead of Id, so an opening saved with no Id reads back with its
        ' "P..." label as Id. Text fields turn "|" into "/". The three position fields are
        ' appended only when CoViTri is set, which gives 9 or 12 fields.
        Return OP_TAG & "|" & If(Name, "").Replace("|"c, "/"c) & "|" & DistAlong.ToString(CultureInfo.InvariantCulture) & "|" &
               Width.ToString(CultureInfo.InvariantCulture) & "|" & SillHeight.ToString(CultureInfo.InvariantCulture) & "|" &
               DoorHeight.ToString(CultureInfo.InvariantCulture) & "|" & If(LoaiCua, "D").Replace("|"c, "/"c) & "|" & IdHieuLuc().Replace("|"c, "/"c) & "|" & If(KyHieuCanh, "").Replace("|"c, "/"c) &
               If(CoViTri, "|" & TamX.ToString(CultureInfo.InvariantCulture) & "|" & TamY.ToString(CultureInfo.InvariantCulture) & "|" & GocU.ToString(CultureInfo.InvariantCulture), "")
    End Function

    Public Shared Function Deserialize(s As String) As WallOpening
        If s Is Nothing OrElse Not s.StartsWith(OP_TAG & "|") Then Return Nothing
        Dim p = s.Split("|"c)
        ' Fewer than six fields yields Nothing. Later fields are optional, so shorter records
        ' still load with defaults.
        If p.Length < 6 Then Return Nothing
        Dim op As New WallOpening With {
            .Name = p(1),
            .DistAlong = PlasterSide.ParseD(p(2), 0),
            .Width = PlasterSide.ParseD(p(3), 0),
            .SillHeight = PlasterSide.ParseD(p(4), 0),
            .DoorHeight = PlasterSide.ParseD(p(5), 0)
        }
        ' A blank type keeps the default "D".
        If p.Length >= 7 AndAlso p(6).Trim.Length > 0 Then op.LoaiCua = p(6).Trim
        If p.Length >= 8 Then op.Id = p(7).Trim
        If p.Length >= 9 Then op.KyHieuCanh = p(8).Trim.ToUpperInvariant
        ' Có đủ tâm và góc → được vẽ.
        If p.Length >= 12 Then
            op.TamX = PlasterSide.ParseD(p(9), 0)
            op.TamY = PlasterSide.ParseD(p(10), 0)
            op.GocU = PlasterSide.ParseD(p(11), 0)
            op.CoViTri = True
        End If
        Return op
    End Function
End Class

''' <summary>
''' Metadata của tường (Shop_Tuong), lưu dưới dạng chuỗi có tag "DATA2".
''' </summary>
Public Class WallData
    Public Const DATA_TAG As String = "DATA2"

    ''' <summary>Tên tường (vd "TL1")</summary>
    Public Property Name As String = ""

    ''' <summary>Có gạch vật liệu (Hatch) hay không.</summary>
    Public Property CoHatch As Boolean = False

    ''' <summary>Ký hiệu vật liệu của tường (VD "G1").</summary>
    Public Property MaterialSymbol As String = ""

    ''' <summary>Độ dày tường (mm).</summary>
    Public Property Width As Double = 200.0

    ''' <summary>Chiều cao tường (mm).</summary>
    Public Property Height As Double = 0.0

    ''' <summary>Trát mặt trái / phải / trên / dưới — mỗi mặt có giá trị trát riêng.</summary>
    Public Property PlasterLeft As New PlasterSide
    Public Property PlasterRight As New PlasterSide
    Public Property PlasterTop As New PlasterSide
    Public Property PlasterBottom As New PlasterSide

    ''' <summary>
    ''' Các cửa nằm trên tường. Lưu trên XData tường (tag "OP").
    ''' </summary>
    Public Property Openings As New List(Of WallOpening)

    ''' <summary>Handle các tường liên kết.</summary>
    Public Property Partners As New List(Of String)

    Public Function CoTrat() As Boolean
        ' Only the left and right faces decide this; top and bottom settings never change the
        ' result.
        Return PlasterLeft.CoTrat() OrElse PlasterRight.CoTrat()
    End Function

    Public Function Clone() As WallData
        Dim d As New WallData With {.Name = Name, .CoHatch = CoHatch,
                                    .MaterialSymbol = MaterialSymbol, .Width = Width, .Height = Height,
                                    .PlasterLeft = PlasterLeft.Clone(), .PlasterRight = PlasterRight.Clone(),
                                    .PlasterTop = PlasterTop.Clone(), .PlasterBottom = PlasterBottom.Clone()}
        ' Openings and plaster sides are cloned one by one, so edits to the copy leave this wall
        ' unchanged. Partners holds strings, which are copied into a new list.
        For Each op In Openings : d.Openings.Add(op.Clone()) : Next
        d.Partners.AddRange(Partners)
        Return d
    End Function

    Public Function Serialize() As String
        ' The field order must match the indices read in Deserialize: name, hatch flag, material,
        ' height, then the left, right, top and bottom tokens.
        Return DATA_TAG & "|" & San(Name) & "|" & If(CoHatch, "1", "0") & "|" & San(MaterialSymbol) & "|" &
               Height.ToString(CultureInfo.InvariantCulture) & "|" &
               PlasterLeft.ToToken() & "|" & PlasterRight.ToToken() & "|" & PlasterTop.ToToken() & "|" & PlasterBottom.ToToken()
    End Function

    Private Shared Function San(s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("|"c, "/"c)
    End Function

    Public Shared Function Deserialize(s As String) As WallData
        ' Nothing or a wrong tag returns Nothing. A tagged record with fewer than nine fields
        ' returns a WallData with default values rather than Nothing.
        If s Is Nothing OrElse Not s.StartsWith(DATA_TAG & "|") Then Return Nothing
        Dim d As New WallData
        Dim p = s.Split("|"c)
        If p.Length < 9 Then Return d
        d.Name = p(1)
        d.CoHatch = (p(2) = "1")
        d.MaterialSymbol = p(3)
        d.Height = PlasterSide.ParseD(p(4), 0)
        d.PlasterLeft = PlasterSide.FromToken(p(5))
        d.PlasterRight = PlasterSide.FromToken(p(6))
        d.PlasterTop = PlasterSide.FromToken(p(7))
        d.PlasterBottom = PlasterSide.FromToken(p(8))
        Return d
    End Function
End Class
End Namespace
