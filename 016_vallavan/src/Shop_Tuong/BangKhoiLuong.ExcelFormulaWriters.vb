' Writes quantity cells into a worksheet row, preferring an Excel formula that references the
' row's own columns whenever the computed total matches a product of that row's fields within 1%.
' Each writer class holds one source row, its worksheet row number and a shared agj whose
' late-bound sheet object receives Cells(row, col).Formula or .Value. When no product matches, the
' writers fall back to explicit factor terms or a rounded number. agq is a separate comparison
' that orders floor rows by a rank looked up from a dictionary, then by area.
Namespace Shop_Tuong
Partial Public Module BangKhoiLuong

    ' The worksheet the row writers below share.
    Friend NotInheritable Class agj
        ''' <summary>
        ''' Declared as Object, so Cells, Formula and Value are resolved by late binding at run
        ''' time.
        ''' </summary>
        Public gse As Object
    End Class

#Region "Ghi tường đặc: D*E*G, D*F*G hoặc tổng từng cặp"
    Partial Friend NotInheritable Class agm
        Public gso As KLCotDong
        Public gsp As Integer
        Public gsq As agj

        ''' <summary>
        ''' Example: SoLuong=2, RongX=100, Cao=3000 gives sCao=600000, so a TongMm2 between 594000
        ''' and 606000 produces =D5*E5*G5 on row 5.
        ''' </summary>
        Friend Sub gss(ByVal colIdx As Integer, ByVal lst As List(Of Double()))
            If lst.Count = 0 Then Return
            Dim s As Double = KLCuaDong.TongMm2(lst)
            Dim sCao As Double = gso.SoLuong * gso.RongX * gso.Cao
            Dim sThang As Double = gso.SoLuong * gso.RongY * gso.Cao
            ' The tolerance is relative (1%), and the > 0 check keeps a zero product from causing
            ' a division by zero.
            If sCao > 0 AndAlso Math.Abs(s - sCao) / sCao < 0.01 Then
                gsq.gse.Cells(gsp, colIdx).Formula = "=D" & gsp & "*E" & gsp & "*G" & gsp
            ElseIf sThang > 0 AndAlso Math.Abs(s - sThang) / sThang < 0.01 Then
                gsq.gse.Cells(gsp, colIdx).Formula = "=D" & gsp & "*F" & gsp & "*G" & gsp
            Else
                ' Fallback: each pair becomes "a*b" via InvM, and the pairs are summed, so the
                ' cell still shows its factors.
                Dim parts As New List(Of String)
                For Each terms As Double() In lst
                    parts.Add(InvM(terms(0)) & "*" & InvM(terms(1)))
                Next
                gsq.gse.Cells(gsp, colIdx).Formula = "=" & String.Join("+", parts.ToArray())
            End If
        End Sub
    End Class
#End Region

#Region "Ghi lanh tô: D*E*G, 2*D*E*G hoặc giá trị"
    Friend NotInheritable Class agn
        Public gst As KLLanhToDong
        Public gsu As Integer
        Public gsv As agj

        Public Sub New(other As agn)
            If Not other Is Nothing Then
                gst = other.gst
                gsu = other.gsu
            End If
        End Sub

        ''' <summary>
        ''' Totals of 1e-6 or less leave the cell untouched. When neither the product nor twice the
        ''' product matches, the value is divided by 1e6 and rounded to 3 places, e.g. 2345678
        ''' becomes 2.346.
        ''' </summary>
        Friend Sub gsw(ByVal colIdx As Integer, ByVal tong As Double)
            If tong <= 0.000001 Then Return

            Dim sNganh As Double = gst.SoLuong * gst.DaiMm * gst.Cao

            If sNganh > 0 AndAlso Math.Abs(tong - sNganh) / sNganh < 0.01 Then
                gsv.gse.Cells(gsu, colIdx).Formula = "=D" & gsu & "*E" & gsu & "*G" & gsu
            ElseIf sNganh > 0 AndAlso Math.Abs(tong - 2 * sNganh) / (2 * sNganh) < 0.01 Then
                gsv.gse.Cells(gsu, colIdx).Formula = "=2*D" & gsu & "*E" & gsu & "*G" & gsu
            Else
                gsv.gse.Cells(gsu, colIdx).Value = Math.Round(tong / 1000000.0, 3)
            End If
        End Sub
    End Class
#End Region

#Region "Ghi lanh tô (cột thứ hai): D*E*G, 2*D*E*G hoặc giá trị"
    Friend NotInheritable Class ago
        Public gsx As KLLanhToDong
        Public gsy As Integer
        Public gsz As agj

        Public Sub New(other As ago)
            If Not other Is Nothing Then
                gsx = other.gsx
                gsy = other.gsy
            End If
        End Sub

        ''' <summary>
        ''' Same matching rules as gsw, applied through this class's own row, row number and sheet
        ''' fields.
        ''' </summary>
        Friend Sub gta(ByVal colIdx As Integer, ByVal tong As Double)
            If tong <= 0.000001 Then Return

            ' Công thức tường minh dạng D*E*G khi khớp tổng
            Dim sNganh As Double = gsx.SoLuong * gsx.DaiMm * gsx.Cao

            If sNganh > 0 AndAlso Math.Abs(tong - sNganh) / sNganh < 0.01 Then
                gsz.gse.Cells(gsy, colIdx).Formula = "=D" & gsy & "*E" & gsy & "*G" & gsy
            ElseIf sNganh > 0 AndAlso Math.Abs(tong - 2 * sNganh) / (2 * sNganh) < 0.01 Then
                gsz.gse.Cells(gsy, colIdx).Formula = "=2*D" & gsy & "*E" & gsy & "*G" & gsy
            Else
                gsz.gse.Cells(gsy, colIdx).Value = Math.Round(tong / 1000000.0, 3)
            End If
        End Sub
    End Class
#End Region

#Region "Ghi dầm: gộp các số hạng giống nhau, dùng E cho chiều dài và D cho số lượng"
    Friend NotInheritable Class agp
        Public gtb As KLDamDong
        Public gtc As Integer
        Public gtd As agj

        Public Sub New(other As agp)
            If Not other Is Nothing Then
                gtb = other.gtb
                gtc = other.gtc
            End If
        End Sub

        ''' <summary>
        ''' Lengths within 1% of DaiMm are replaced by a reference to column E, so terms that differ
        ''' only slightly share one key and are counted together.
        ''' </summary>
        Friend Sub gte(ByVal colIdx As Integer, ByVal terms As List(Of Double()))
            If terms.Count = 0 Then Return
            Dim dem As New Dictionary(Of String, Integer)
            For Each t As Double() In terms
                Dim dai As String = If(gtb.DaiMm > 0 AndAlso Math.Abs(t(0) - gtb.DaiMm) / gtb.DaiMm < 0.01, "E" & gtc, InvM(t(0)))
                Dim key As String = dai & "*" & InvM(t(1))
                If dem.ContainsKey(key) Then
                    dem(key) += 1
                Else
                    dem(key) = 1
                End If
            Next

            Dim parts As New List(Of String)
            For Each kv As KeyValuePair(Of String, Integer) In dem
                Dim heSo As String = ""
                ' Example: SoLuong=3 with one key "E7*200" counted 3 times gives =D7*E7*200. With
                ' several distinct keys, a repeated key gets its count as a plain multiplier
                ' instead.
                If dem.Count = 1 AndAlso kv.Value = gtb.SoLuong Then
                    heSo = "D" & gtc & "*"
                ElseIf dem.Count = 1 AndAlso kv.Value = 2 * gtb.SoLuong Then
                    heSo = "2*D" & gtc & "*"
                ElseIf kv.Value > 1 Then
                    heSo = kv.Value & "*"
                End If
                parts.Add(heSo & kv.Key)
            Next

            gtd.gse.Cells(gtc, colIdx).Formula = "=" & String.Join("+", parts.ToArray())
        End Sub
    End Class
#End Region

#Region "So sánh dòng sàn: theo thứ tự loại, rồi diện tích giảm dần"
    Friend NotInheritable Class agq
        Public gtf As Dictionary(Of String, Integer)

        Public Sub New(other As agq)
            If Not other Is Nothing Then gtf = other.gtf
        End Sub

        ''' <summary>
        ''' Every LoaiDong must be a key in gtf, because the indexer throws for a missing key. A
        ''' negative result puts dong1 first.
        ''' </summary>
        Friend Function gtg(dong1 As KLSanDong, dong2 As KLSanDong) As Integer
            Dim r As Integer = gtf(dong1.LoaiDong).CompareTo(gtf(dong2.LoaiDong))
            If r <> 0 Then
                Return r
            Else
                ' The operands are swapped so that the larger DienTichMm2 sorts first among rows
                ' of equal rank.
                Return dong2.DienTichMm2.CompareTo(dong1.DienTichMm2)
            End If
        End Function
    End Class
#End Region

End Module
End Namespace
