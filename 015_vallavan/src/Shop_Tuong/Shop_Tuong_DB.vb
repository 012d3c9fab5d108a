' Keeps two editable lists in pipe-delimited text files under the user's application data folder:
' wall materials with a hatch pattern and scale, and door types. Each store module reads its file
' the first time Items is used and caches the list. If the file is missing, unreadable or has no
' valid rows, it uses built-in defaults instead. Save rewrites the whole file and then reloads it,
' so the cache always matches what parsing gives back.
Imports System.IO

Namespace Shop_Tuong
    Public Class WallMaterial
        ' Name = tên đầy đủ (vd "Gạch đất sét nung")
        ' Symbol = ký hiệu (vd "GDN"), dùng để lookup
        ' HatchPattern + HatchScale: mẫu hatch của vật liệu
        '   - Default ANSI31 scale 20
        '   - GDN: ANSI31 scale 20
        '   - GKN: ANSI32 scale 20
        '   - AAC: AR-CONC scale 1
        Public Property Name As String = ""
        Public Property Symbol As String = ""
        Public Property HatchPattern As String = "ANSI31"
        Public Property HatchScale As Double = 20.0
    End Class

    Public Module MaterialStore
        ''' <summary>
        ''' Stays Nothing until Items is first read and is replaced by each Save; callers get this
        ''' same list instance, so edits they make change the cache but are not written to disk.
        ''' </summary>
        Private _items As List(Of WallMaterial)

        Public ReadOnly Property Items As List(Of WallMaterial)
            Get
                If _items Is Nothing Then _items = Load()
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Returns the first entry whose Symbol matches, ignoring case, so "gdn" finds the GDN
        ''' default; a later duplicate symbol is never reached. A Nothing symbol returns Nothing
        ''' without loading.
        ''' </summary>
        Public Function FindBySymbol(symbol As String) As WallMaterial
            If symbol Is Nothing Then Return Nothing
            For Each m In Items
                If String.Equals(m.Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then Return m
            Next
            Return Nothing
        End Function

        Private Function FilePath() As String
            ' Creating the folder on every call lets the first Save succeed on a new machine; a
            ' failure here is swallowed inside Load but propagates out of Save.
            Dim dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "sxCAD", "ShopTuong")
            Directory.CreateDirectory(dir)
            Return Path.Combine(dir, "materials.txt")
        End Function

        ''' <summary>
        ''' Builds a new list on each call, so edits to one default list never leak into a later
        ''' fallback.
        ''' </summary>
        Private Function Defaults() As List(Of WallMaterial)
            Return New List(Of WallMaterial) From {
                New WallMaterial() With {.Name = "Gạch đất sét nung", .Symbol = "GDN",
                                          .HatchPattern = "ANSI31", .HatchScale = 20.0},
                New WallMaterial() With {.Name = "Gạch không nung", .Symbol = "GKN",
                                          .HatchPattern = "ANSI32", .HatchScale = 20.0},
                New WallMaterial() With {.Name = "Gạch bê tông khí chưng áp", .Symbol = "AAC",
                                          .HatchPattern = "AR-CONC", .HatchScale = 1.0}
            }
        End Function

        Public Function Load() As List(Of WallMaterial)
            Dim result As New List(Of WallMaterial)
            Try
                Dim p = FilePath()
                If File.Exists(p) Then
                    ' Lines with fewer than four fields or a blank name are skipped, and fields
                    ' after the fourth are ignored.
                    For Each line In File.ReadAllLines(p)
                        ' Format: Name|Symbol|Pattern|Scale
                        Dim parts = line.Split("|"c)
                        If parts.Length >= 4 AndAlso parts(0).Trim().Length > 0 Then
                            ' A scale that fails to parse falls back to 20; "2,5" fails because
                            ' Float style under the invariant culture does not allow a comma, so
                            ' that row gets scale 20.
                            Dim scale = 20.0
                            Dim parsed As Double
                            If Double.TryParse(parts(3), Globalization.NumberStyles.Float,
                                            Globalization.CultureInfo.InvariantCulture, parsed) Then scale = parsed
                            ' The pattern is upper-cased, so "ar-conc" is stored as "AR-CONC";
                            ' Symbol may stay empty.
                            result.Add(New WallMaterial() With {
                                .Name = parts(0).Trim(),
                                .Symbol = parts(1).Trim(),
                                .HatchPattern = parts(2).Trim().ToUpperInvariant(),
                                .HatchScale = scale
                            })
                        End If
                    Next
                End If
            Catch
            End Try
            ' Rows added before an exception are kept, and only an empty result brings in the
            ' defaults, so a file with no valid rows acts like a missing file.
            If result.Count = 0 Then result = Defaults()
            Return result
        End Function

        Public Sub Save(ByVal list As List(Of WallMaterial))
            ' On a write failure the error is passed on and Items keeps its previous contents.
                Dim lines As New List(Of String)
                For Each m In list
                    ' Unnamed entries are dropped here because Load would skip them anyway.
                    If m.Name Is Nothing OrElse m.Name.Trim().Length = 0 Then Continue For
                    ' Pipes inside values become slashes so no value can split into extra fields.
                    ' A Nothing symbol is written as empty and a Nothing pattern as ANSI31. The
                    ' scale uses the invariant culture so Load can parse it back.
                    lines.Add(m.Name.Replace("|"c, "/"c) & "|" &
                              (If(m.Symbol, "")).Replace("|"c, "/"c) & "|" &
                              (If(m.HatchPattern, "ANSI31")).Replace("|"c, "/"c) & "|" &
                              m.HatchScale.ToString(Globalization.CultureInfo.InvariantCulture))
                Next
                ' Saving a list with no named entries writes an empty file, which the next Load
                ' turns back into the defaults.
                File.WriteAllLines(FilePath(), lines.ToArray())
                ' Reloading picks up the trimming and upper-casing Load applies, instead of
                ' caching the caller's list.
                _items = Load()
        End Sub
    End Module

    Public Class DoorType
        Public Property Name As String = ""
        Public Property Symbol As String = ""
    End Class

    Public Module DoorTypeStore
        ''' <summary>
        ''' Uses the same lazy-load, cache and reload-on-save pattern as the material store, backed
        ''' by its own file.
        ''' </summary>
        Private _items As List(Of DoorType)

        Public ReadOnly Property Items As List(Of DoorType)
            Get
                If _items Is Nothing Then _items = Load()
                Return _items
            End Get
        End Property

        Public Function FindBySymbol(symbol As String) As DoorType
            If symbol Is Nothing Then Return Nothing
            For Each t In Items
                If String.Equals(t.Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then Return t
            Next
            Return Nothing
        End Function

        Private Function FilePath() As String
            Dim dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "sxCAD", "ShopTuong")
            Directory.CreateDirectory(dir)
            Return Path.Combine(dir, "doortypes.txt")
        End Function

        Private Function Defaults() As List(Of DoorType)
            Return New List(Of DoorType) From {
                New DoorType() With {.Name = "Cửa đi", .Symbol = "D"},
                New DoorType() With {.Name = "Cửa sổ", .Symbol = "W"},
                New DoorType() With {.Name = "Vách kính", .Symbol = "VK"},
                New DoorType() With {.Name = "Ô thủng", .Symbol = "OT"},
                New DoorType() With {.Name = "Cửa thép", .Symbol = "CT"},
                New DoorType() With {.Name = "Cửa gỗ", .Symbol = "CG"}
            }
        End Function

        Public Function Load() As List(Of DoorType)
            Dim result As New List(Of DoorType)
            Try
                Dim p = FilePath()
                If File.Exists(p) Then
                    For Each line In File.ReadAllLines(p)
                        Dim parts = line.Split("|"c)
                        ' Only name and symbol are read; lines with fewer than two fields or a
                        ' blank name are skipped.
                        If parts.Length >= 2 AndAlso parts(0).Trim().Length > 0 Then
                            result.Add(New DoorType() With {
                                .Name = parts(0).Trim(),
                                .Symbol = parts(1).Trim()
                            })
                        End If
                    Next
                End If
            Catch
            End Try
            If result.Count = 0 Then result = Defaults()
            Return result
        End Function

        Public Sub Save(ByVal list As List(Of DoorType))
                Dim lines As New List(Of String)
                For Each t In list
                    If t.Name Is Nothing OrElse t.Name.Trim().Length = 0 Then Continue For
                    ' Pipes in values become slashes so each line splits into exactly two fields
                    ' when read back.
                    lines.Add(t.Name.Replace("|"c, "/"c) & "|" &
                              (If(t.Symbol, "")).Replace("|"c, "/"c))
                Next
                File.WriteAllLines(FilePath(), lines.ToArray())
                _items = Load()
        End Sub
    End Module

    ''' <summary>
    ''' Holds fields only and has no behaviour; LoaiDong starts as "O", and both lists are created
    ''' with each instance, so they are never Nothing.
    ''' </summary>
    Public Class KLSanDong
        Public KyHieu As String = ""
        Public LoaiDong As String = "O"
        Public ChiVk As Boolean = False
        Public SoLuong As Integer
        Public DaiMm, RongMm, DayMm As Double
        Public LaChuNhat As Boolean
        Public DienTichMm2, ChuViMm As Double
        Public TruBtMm3, TruVkMm2 As Double
        Public CacTam As New List(Of Autodesk.AutoCAD.Geometry.Point2d)
        Public CacCanh As New List(Of Double)
    End Class

End Namespace
