' Computes pile-cap quantities for an estimate table and appends its rows through ThemHangMuc.
' Foundations with identical dimensions, pile count, pile size, Ht and pile shape are merged into
' one KLMongItem, which counts them and converts millimetres to metres. Each group then produces
' rows for cap formwork and concrete, column-stub formwork and concrete when a stub exists, and
' piles when the cap has any. Every row is guarded by DKL having the needed index, and stt is
' passed ByRef so numbering carries across calls.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.mdll_TKL
Namespace KHUNG_BTCT_3D
Friend Module KL_MongCoc_3D
    ' =========================================================================
    ' CLASS NOI BO: Item gom nhom theo (Lx,Ly,H,Cor)
    ' =========================================================================
    Private Class KLMongItem
        ''' <summary>
        ''' Number of foundations merged into this group; it multiplies every quantity below.
        ''' </summary>
        Public SoMong As Integer
        Public Labels As New List(Of String)()
        Public ReadOnly Property LabelStr As String
            Get
                ' Labels is never empty, because each new group gets a label right after it is
                ' created, so the first foundation's label stands for the whole group.
                Return Labels(0)
            End Get
        End Property

        ' Kich thuoc thuc te (m)
        Public Lx As Double
        Public Ly As Double
        Public H As Double

        ''' <summary>
        ''' True only when stub height, Lx1 and Ly1 are all positive; otherwise the stub rows are
        ''' skipped.
        ''' </summary>
        Public HasCoCot As Boolean
        Public Lx1 As Double
        Public Ly1 As Double
        Public HCoCot As Double
        ''' <summary>
        ''' HasCoc and SoLuongCoc both come from Piles.Count, so a cap without piles produces no
        ''' pile row.
        ''' </summary>
        Public HasCoc As Boolean
        Public SoLuongCoc As Integer
        Public PileSize As Double ' Tiet dien coc
        Public Ht As Double
        ''' <summary>
        ''' Set when PileShape equals 2; no quantity below reads it.
        ''' </summary>
        Public IsCircle As Boolean
    End Class

    ''' <summary>
    ''' Builds the grouping key from the raw millimetre values joined with "|". The label is not
    ''' part of the key, so differently named caps of the same size merge, while values differing in
    ''' any digit stay separate.
    ''' </summary>
    Private Function GetFingerprint(d As PilecapDesignData) As String
        Return d.Lx & "|" & d.Ly & "|" & d.H & "|" & d.Lx1 & "|" & d.Ly1 & "|" & d.HCoCot & "|" & d.Piles.Count & "|" & d.PileSize & "|" & d.Ht & "|" & d.PileShape
    End Function

    Friend Sub TinhKLMongCoc(foundations As Dictionary(Of String, PilecapDesignData), strs As List(Of List(Of String)), ByRef stt As Integer, MaHieu_dt As List(Of String), NoiDung_dt As List(Of String), DonVi_dt As List(Of String), DonGia_dt As List(Of Double), DKL As List(Of DuToan.DinhMuc))
        ' A null or empty input adds nothing and leaves stt unchanged.
        If foundations Is Nothing OrElse foundations.Count = 0 Then Exit Sub
        Dim GroupedItems As New Dictionary(Of String, KLMongItem)
        ' Shows up to three decimals with no trailing zeros, e.g. 1.2 prints "1.2" and 0.8 prints
        ' "0.8".
        Dim kar As String = "0.###"

        For Each kvp In foundations
            Dim f = kvp.Value
            ' Falls back to the dictionary key when the foundation has no label of its own.
            Dim label = If(f.Label <> "", f.Label, kvp.Key)
            Dim key = GetFingerprint(f)
            If Not GroupedItems.ContainsKey(key) Then
                ' The first foundation of a group sets all its sizes, e.g. Lx 1200 mm becomes 1.2
                ' m, rounded to 4 decimals.
                GroupedItems(key) = New KLMongItem() With {
                    .SoMong = 0,
                    .Lx = Math.Round(f.Lx * 0.001, 4),
                    .Ly = Math.Round(f.Ly * 0.001, 4),
                    .H = Math.Round(f.H * 0.001, 4),
                    .HasCoCot = (f.HCoCot > 0 AndAlso f.Lx1 > 0 AndAlso f.Ly1 > 0),
                    .Lx1 = Math.Round(f.Lx1 * 0.001, 4),
                    .Ly1 = Math.Round(f.Ly1 * 0.001, 4),
                    .HCoCot = Math.Round(f.HCoCot * 0.001, 4),
                    .HasCoc = f.Piles.Count > 0,
                    .SoLuongCoc = f.Piles.Count,
                    .PileSize = Math.Round(f.PileSize * 0.001, 4),
                    .Ht = Math.Round(f.Ht * 0.001, 4),
                    .IsCircle = (f.PileShape = 2)
                    }
            End If

            ' Counting happens after creation, so a new group starts at 1.
            GroupedItems(key).SoMong += 1
            GroupedItems(key).Labels.Add(label)
        Next

        ' ---- Xuat ra bang ----
        For Each item In GroupedItems.Values
            ' Each group is wrapped in its own one-item list, so every group gets separate rows.
            Dim items = New List(Of KLMongItem) From {item}

            ' --- 1. VKDAI ---
            If DKL.Count > 21 Then
                ' Cap formwork is the side area 2×(Lx+Ly)×H per cap, e.g. 3 caps of 1.2×1.5×0.8
                ' give 3×2×2.7×0.8 = 12.96.
                ThemHangMuc(strs, stt, 21, 21, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, items,
                    Function(m) m.LabelStr & " - VK đài",
                    Function(m) m.SoMong & "×2×(" & m.Lx.ToString(kar) & "+" & m.Ly.ToString(kar) & ")×" & m.H.ToString(kar),
                    Function(m) m.SoMong * 2 * (m.Lx + m.Ly) * m.H,
                    Function(m) New List(Of String) From {m.LabelStr, CStr(m.SoMong), m.Lx.ToString(kar), m.Ly.ToString(kar), m.H.ToString(kar)},
                    "MÓNG CỌC")
            End If

            ' Cap concrete is Lx×Ly×H per cap; the same 3 caps give 3×1.2×1.5×0.8 = 4.32.
            If DKL.Count > 23 Then
                ThemHangMuc(strs, stt, 23, 23, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, items,
                    Function(m) m.LabelStr & " - BT đài",
                    Function(m) m.SoMong & "×" & m.Lx.ToString(kar) & "×" & m.Ly.ToString(kar) & "×" & m.H.ToString(kar),
                    Function(m) m.SoMong * m.Lx * m.Ly * m.H,
                    Function(m) New List(Of String) From {m.LabelStr, CStr(m.SoMong), m.Lx.ToString(kar), m.Ly.ToString(kar), m.H.ToString(kar)},
                    "MÓNG CỌC")
            End If

            ' --- 3. VKCOCOT ---
            If item.HasCoCot AndAlso DKL.Count > 21 Then
                ' Stub formwork reuses norm index 21 like the cap, but its detail label gets the
                ' "(cc)" suffix and the section "CỔ CỘT".
                ThemHangMuc(strs, stt, 21, 21, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, items,
                    Function(m) m.LabelStr & " - VK cổ cột",
                    Function(m) m.SoMong & "×2×(" & m.Lx1.ToString(kar) & "+" & m.Ly1.ToString(kar) & ")×" & m.HCoCot.ToString(kar),
                    Function(m) m.SoMong * 2 * (m.Lx1 + m.Ly1) * m.HCoCot,
                    Function(m) New List(Of String) From {m.LabelStr & "(cc)", CStr(m.SoMong), m.Lx1.ToString(kar), m.Ly1.ToString(kar), m.HCoCot.ToString(kar)},
                    "CỔ CỘT")
            End If


            If item.HasCoCot AndAlso DKL.Count > 23 Then
                ThemHangMuc(strs, stt, 23, 23, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, items,
                    Function(m) m.LabelStr & " - BT cổ cột",
                    Function(m) m.SoMong & "×" & m.Lx1.ToString(kar) & "×" & m.Ly1.ToString(kar) & "×" & m.HCoCot.ToString(kar),
                    Function(m) m.SoMong * m.Lx1 * m.Ly1 * m.HCoCot,
                    Function(m) New List(Of String) From {m.LabelStr & "(cc)", CStr(m.SoMong), m.Lx1.ToString(kar), m.Ly1.ToString(kar), m.HCoCot.ToString(kar)},
                    "CỔ CỘT")
            End If

            ' Pile quantity is caps × piles per cap × a fixed 30, e.g. 3×4×30 = 360; the detail
            ' row puts the total pile count in the second cell.
            If item.HasCoc AndAlso DKL.Count > 24 Then
                ThemHangMuc(strs, stt, 24, 24, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL, items,
                    Function(m) m.LabelStr & " - cọc",
                    Function(m) m.SoMong & "×" & m.SoLuongCoc & "×30",
                    Function(m) m.SoMong * m.SoLuongCoc * 30.0,
                    Function(m) New List(Of String) From {m.LabelStr, CStr(m.SoMong * m.SoLuongCoc), "30", "", ""},
                    "CỌC")
            End If
        Next
    End Sub

End Module
End Namespace
