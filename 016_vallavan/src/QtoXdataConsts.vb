Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Hằng số và Data Class dùng chung cho QTO XData
''' Đảm bảo đồng bộ giữa CmdDebugQto và QtoCalculator
''' </summary>
Public Module QtoXdataConsts

    ''' <summary>
    ''' Application name cho QTO XData — PHẢI đọc/ghi cùng tên
    ''' </summary>
    Public Const QTO_APP As String = "vallaVan.BIM.QTO"

    ''' <summary>
    ''' Danh sách Object Type Key hợp lệ
    ''' Dùng để xác định loại cấu kiện và phương pháp tính toán
    ''' </summary>
    Public Const TYPE_COLUMN As String = "column"
    Public Const TYPE_BEAM As String = "beam"
    Public Const TYPE_FLOOR As String = "floor"
    Public Const TYPE_WALL As String = "wall"
    Public Const TYPE_WALL_DOOR As String = "door"
    Public Const TYPE_WALL_WINDOW As String = "window"
    Public Const TYPE_FOUNDATION As String = "foundation"

    ''' <summary>
    ''' Every key here must match a Case in QtoCalculator.Calculate exactly, because an unmatched
    ''' key makes Calculate return Nothing.
    ''' </summary>
    Public Const TYPE_PILECAP As String = "pilecap"
    Public Const TYPE_STRIPFOUND As String = "stripfound"
    Public Const TYPE_GRADEBEAM As String = "gradebeam"

    ''' <summary>
    ''' Ghi QTO XData lên một Solid3d
    ''' Format XData: typeKey | rawData (phần tách bằng dấu |)
    ''' Ví dụ: "column" | "300|400|3000|0|0"
    ''' </summary>
    Public Sub WriteQtoXdata(solid As Solid3d, typeKey As String, qtoData As String)
        ' A missing solid is ignored silently. Setting XData also requires the solid to be open
        ' for write.
        If solid Is Nothing Then Return

        ' Đảm bảo RegApp được đăng ký trước khi ghi
        Xdatas.AddRegApp(QTO_APP)

        ' Tạo ResultBuffer XData
        Dim rb As New ResultBuffer()
        ' ReadQtoXdata reads these values by position (index 1 is the type key, index 2 is the raw
        ' data), so this order must not change.
        rb.Add(New TypedValue(1001, QTO_APP))       ' Application name
        rb.Add(New TypedValue(1000, typeKey))       ' ObjectType Key
        rb.Add(New TypedValue(1000, qtoData))       ' RawData string

        solid.XData = rb
    End Sub

    ''' <summary>
    ''' Đọc QTO XData từ Solid3d
    ''' Trả về Nothing nếu không có hoặc không đủ dữ liệu
    ''' </summary>
    Public Function ReadQtoXdata(solid As Solid3d) As QtoData
        If solid Is Nothing Then Return Nothing

        Dim rb As ResultBuffer = solid.GetXDataForApplication(QTO_APP)
        If rb Is Nothing Then Return Nothing

        Dim arr = rb.AsArray()
        ' A group with fewer than three values, for example an app name and type key but no raw
        ' data, is treated as having no QTO data.
        If arr.Length < 3 Then Return Nothing

        ' arr(0) = App name (1001)
        ' arr(1) = TypeKey (1000)
        ' arr(2) = RawData (1000)
        Return New QtoData() With {
            .TypeKey = arr(1).Value.ToString(),
            .RawData = arr(2).Value.ToString()
        }
    End Function

    ''' <summary>
    ''' Data structure đại diện cho QTO XData đã đọc
    ''' </summary>
    Public Class QtoData
        ''' <summary>Object Type Key (column, beam, floor...)</summary>
        Public TypeKey As String = ""

        ''' <summary>Dữ liệu thô dạng "val1|val2|val3" (tham chiếu block động)</summary>
        Public RawData As String = ""

        ''' <summary>Parse RawData thành mảng Double</summary>
        Public Function Values() As Double()
            ' An empty string gives an empty array, so the length checks in Calculate reject it.
            If String.IsNullOrEmpty(RawData) Then Return {}
            Dim parts = RawData.Split("|"c)
            ' There is one slot per part, so a trailing "|" adds an extra element. For example,
            ' "300|400|" gives three values, the last one 0.
            Dim vals(parts.Length - 1) As Double
            Dim ci = System.Globalization.CultureInfo.InvariantCulture
            For i = 0 To parts.Length - 1
                ' Invariant culture lets "12.5" parse the same on any locale. A part that fails to
                ' parse stays 0, so "300|abc|3000" gives {300, 0, 3000}.
                Double.TryParse(parts(i), Globalization.NumberStyles.Any, ci, vals(i))
            Next
            Return vals
        End Function
    End Class

End Module
