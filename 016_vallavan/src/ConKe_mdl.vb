''' <summary>
''' Lays out chair bars on a square grid over a bounding box and counts them. Grid points that fall
''' outside the polygon, or inside any hole, are skipped. Each kept point gets one bar through
''' AddTH38s, and the bar runs along X on even rows and along Y on odd rows. ParseKichThuocConKe
''' turns a size string such as "100x50x30" into three positive lengths. The first-stage coordinate
''' test and the hole test both call Coords.Inside. Grid rows step up in y, and each row steps
''' across in x.
''' </summary>
Module ConKe_mdl
    'Hàm raải CON KÊ theo lưới, giống bên RaiMepTang
    Public Function RaiConKe2Phuong(minX As Double, minY As Double,
                                     maxX As Double, maxY As Double,
                               KhoangRai As Double,
                               DK As Double,
                               L1 As Double,
                               L2 As Double,
                               L3 As Double,
                               polygon As Autodesk.AutoCAD.Geometry.Point3dCollection,
                               holes As List(Of Autodesk.AutoCAD.Geometry.Point3dCollection)) As Integer
        ' The grid starts 200 units inside each edge and stops once past max minus 200; with minX
        ' 0, maxX 1000 and KhoangRai 300, x takes 200, 500, 800.
        Dim KhoangCachBienTuong As Double = 200
        Dim soLuongRai As Integer = 0
        Dim index As Integer = 0
        Dim Hientai As String = "CON KÊ"
        Dim ss As Double = 1

        Dim y As Double = minY + KhoangCachBienTuong
        While y <= maxY - KhoangCachBienTuong
            Dim x As Double = minX + KhoangCachBienTuong
            While x <= maxX - KhoangCachBienTuong
                Dim pt As New Autodesk.AutoCAD.Geometry.Point3d(x, y, 0)
                ' Kiểm tra điểm nằm trong vùng và ngoài lỗ như cũ
                If (polygon IsNot Nothing AndAlso Not vallavan.Mat_Bang_Dam.Coords.Inside(pt, polygon)) Then
                    x += KhoangRai
                    Continue While
                End If

                Dim inHole As Boolean = False
                If holes IsNot Nothing Then
                    For Each hole In holes
                        If vallavan.Mat_Bang_Dam.Coords.Inside(pt, hole) Then
                            inHole = True
                            Exit For
                        End If
                    Next
                End If
                If inHole Then
                    x += KhoangRai
                    Continue While
                End If

                ' index goes up once per y row, so the first row (y = minY + 200) is row 0 and
                ' places X bars, the next row Y bars, and so on.
                If (index Mod 2 = 0) Then
                    ' Đặt thép song song X trên một hàng
                    Dim plX As Double = x - L3 / 2
                    ' The bar of length L3 is centred on the grid point: x 500 and L3 200 give
                    ' ends at 400 and 600.
                    Dim prX As Double = x + L3 / 2
                    mdl_thep_thay_doi_chieu_dai.AddTH38s(0, 0, 0, 0,
                                   L1, L2, L3,
                                   Hientai, ss, "CK", DK, 1,
                                   plX, y,
                                   prX, y)
                Else
                    ' Đặt thép song song Y trên một cột
                    Dim plY As Double = y - L3 / 2
                    Dim prY As Double = y + L3 / 2
                    mdl_thep_thay_doi_chieu_dai.AddTH38s(0, 0, 0, 0,
                                   L1, L2, L3,
                                   Hientai, ss, "CK", DK, 1,
                                   x, plY,
                                   x, prY)
                End If
                ' Only points that received a bar are counted, so the result is the number placed,
                ' not the grid size.
                soLuongRai += 1
                x += KhoangRai
            End While
            index += 1
            y += KhoangRai
        End While


        Return soLuongRai
    End Function


    Public Function ParseKichThuocConKe(KichThuoc As String, ByRef L1 As Double, ByRef L2 As Double, ByRef L3 As Double) As Boolean
        Try
            ' Tách chuỗi theo ký tự 'x' hoặc 'X'
            Dim parts = KichThuoc.Replace(" ", "").Split("x"c, "X"c)
            If parts.Length <> 3 Then Return False

            L1 = Convert.ToDouble(parts(0))
            L2 = Convert.ToDouble(parts(1))
            L3 = Convert.ToDouble(parts(2))
            ' Zero or negative lengths are rejected, though the parsed values remain in L1 to L3.
            Return L1 > 0 AndAlso L2 > 0 AndAlso L3 > 0
        Catch
            Return False
        End Try
    End Function

End Module
