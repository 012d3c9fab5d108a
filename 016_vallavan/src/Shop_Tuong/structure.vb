' Holds simple data types for wall materials, door types and a record of dimensions, areas and
' point lists, plus a per-user door-type list kept on disk. DoorTypeStore loads that list on first
' read of Items and caches it. Save writes the list to disk, then reloads it, so the cache always
' matches what Load would return.
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong

Public Class WallMaterial
    Public Property Name As String = ""
    Public Property Symbol As String = ""
    Public Property HatchPattern As String = "ANSI31"
    Public Property HatchScale As Double = 20
End Class
Public Class DoorType
    Public Property Name As String = ""
    Public Property Symbol As String = ""
End Class
Public Module DoorTypeStore

    Private _items As List(Of DoorType)

    Public ReadOnly Property Items As List(Of DoorType)
        Get
            ' The first read triggers Load; later reads return the same cached list object.
            If _items Is Nothing Then _items = Load()
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Matches ignore case and the first match wins, so "d" finds "D"; a Nothing symbol or no match
    ''' returns Nothing.
    ''' </summary>
    Public Function FindBySymbol(symbol As String) As DoorType
        If symbol Is Nothing Then Return Nothing
        For Each d As DoorType In Items
            If String.Equals(d.Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then Return d
        Next
        Return Nothing
    End Function

    Private Function FilePath() As String
        Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                     "vallaVan", "ShopTuong")
        ' Ensures the folder exists on every call, so both reading and writing can assume it is
        ' there.
        IO.Directory.CreateDirectory(folder)
        Return IO.Path.Combine(folder, "doortypes.txt")
    End Function

    '  Hàng Cửa/cửa sổ mặc định (lần chạy đầu) 
    Private Function Defaults() As List(Of DoorType)
        Return New List(Of DoorType) From {
            New DoorType With {.Name = "Cửa đi", .Symbol = "D"},
            New DoorType With {.Name = "Cửa sổ", .Symbol = "W"},
            New DoorType With {.Name = "Vách kính", .Symbol = "VK"},
            New DoorType With {.Name = "Ô thủng", .Symbol = "OT"},
            New DoorType With {.Name = "Cửa thép", .Symbol = "CT"},
            New DoorType With {.Name = "Cửa gỗ", .Symbol = "CG"}
        }
    End Function

    ''' <summary>
    ''' Each line is split on '|', and a line is kept only when it has at least two fields and a
    ''' non-blank name; extra fields are ignored. For example, "Glass | G" gives Name "Glass" and
    ''' Symbol "G". Any exception is swallowed and leaves whatever was read so far.
    ''' </summary>
    Public Function Load() As List(Of DoorType)
        Dim list As New List(Of DoorType)
        Try
            Dim f = FilePath()
            If IO.File.Exists(f) Then
                For Each ln In IO.File.ReadAllLines(f)
                    Dim p = ln.Split("|"c)
                    If p.Length >= 2 AndAlso p(0).Trim().Length > 0 Then
                        list.Add(New DoorType With {.Name = p(0).Trim(), .Symbol = p(1).Trim()})
                    End If
                Next
            End If
        Catch
        End Try
        ' An absent, empty or unreadable file yields the six defaults, so the result is never
        ' empty.
        If list.Count = 0 Then list = Defaults()
        Return list
    End Function

    Public Sub Save(list As List(Of DoorType))
            Dim lines As New List(Of String)
            For Each d As DoorType In list
                If d.Name Is Nothing OrElse d.Name.Trim().Length = 0 Then Continue For
                ' Any '|' becomes '/', so each saved line splits back into exactly the name and
                ' symbol. A Nothing symbol is saved as empty.
                lines.Add(d.Name.Replace("|"c, "/"c) & "|" & (If(d.Symbol, "")).Replace("|"c, "/"c))
            Next
            IO.File.WriteAllLines(FilePath(), lines.ToArray())
            ' If every name was blank, the file is empty and the reload gives the defaults.
            _items = Load()
    End Sub
End Module

Public Class KLSanDong
    Public KyHieu As String = ""
    Public LoaiDong As String = "O"
    Public ChiVk As Boolean = False
    Public SoLuong As Integer
    Public DaiMm As Double
    Public RongMm As Double
    Public DayMm As Double
    Public LaChuNhat As Boolean
    Public DienTichMm2 As Double
    Public ChuViMm As Double
    Public TruBtMm3 As Double
    Public TruVkMm2 As Double

    ''' <summary>
    ''' Both lists are created with each instance, so they start empty rather than Nothing.
    ''' </summary>
    Public CacTam As New List(Of Point2d)
    Public CacCanh As New List(Of Double)
End Class

End Namespace
