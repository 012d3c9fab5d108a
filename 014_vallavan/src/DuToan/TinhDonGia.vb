' Prices a bill of quantities from the norm list and the monthly price list, and changes all three
' lists in place. Calculate first builds each norm's unit price from its resource prices and the
' three percentage markups. It then prices each quantity line through its matching norm and adds
' that line's resource quantities to the price list totals. Clone is the reflection copy used both
' for the per-line resource rows and for new price entries.
Imports System.Windows.Forms

Namespace DuToan
Module TinhDonGia
    Sub Calculate(ByVal _DKL As List(Of DinhMuc), ByVal _DMS As List(Of DinhMuc), ByVal _DGT As List(Of DinhMuc), ByVal _GT As Double, ByVal _LN As Double, ByVal _VAT As Double)
        ' Lines with a quantity at or below 0.00001 are ignored; if none remain, a message is
        ' shown and no list is changed.
        Dim DKL = (From x In _DKL Where x.KhoiLuong > 0.00001).ToList
        If DKL.Count = 0 Then
            MessageBox.Show("Không có khối lượng", "NORSALIO dự toán 5 phút")
            Exit Sub
        End If
        ' Price-list totals are reset so each run's sums start from zero.
        For Each dm In _DGT
            dm.KhoiLuong = 0
            dm.ThanhTien = 0
        Next


        For Each DMS In _DMS
            DMS.DonGia = 0
            For Each VL As DinhMuc In DMS.VLNCM
                Dim v As DinhMuc = Nothing
                Dim CoVL = (From x In _DGT
                            Where Strs.Eq(x.MaHieu, VL.MaHieu)).ToList
                ' When several price entries share a code, the first one is used.
                If CoVL.Count > 1 Then
                    v = CoVL(0)
                ElseIf CoVL.Count = 1 Then
                    v = CoVL(0)
                End If
                ' A code with no price entry gets a copy of the norm line appended. This
                ' means every resource code has at least one price-list entry before the second
                ' loop.
                If v Is Nothing Then
                    v = Clone(VL)
                    _DGT.Add(v)
                End If
                If v IsNot Nothing Then
                    VL.GiaThang = v.GiaThang
                    ' For example, a norm of 2 with coefficient 1 at a price of 100 adds 200.
                    DMS.DonGia += VL.DM * VL.HeSo * VL.GiaThang
                End If
            Next
            ' The markups compound: with GT 10, LN 5 and VAT 10, 200 becomes 200 × 1.1 × 1.05 ×
            ' 1.1 = 254.1.
            DMS.DonGia *= (1 + _GT / 100) * (1 + _LN / 100) * (1 + _VAT / 100)
        Next

        For Each KL In DKL
            Dim DM = (From x In _DMS Where Strs.Eq(x.MaHieu, KL.MaHieu)).ToList
            Dim DS As DinhMuc = Nothing
            ' Norms that share a code are told apart by name with diacritics removed; a quantity
            ' line with no matching norm is skipped and keeps its old values.
            If DM.Count > 1 Then
                DS = (From x In DM
                      Where Strs.Eq(Strs.RemoveUnicode(x.TenCongViec), Strs.RemoveUnicode(KL.TenCongViec))
                      ).FirstOrDefault
            ElseIf DM.Count = 1 Then
                DS = DM(0)
            End If
            If DS Is Nothing Then
                Continue For
            End If
            KL.DonGia = DS.DonGia


            KL.VLNCM = New List(Of DinhMuc)
            For Each VLNCM In DS.VLNCM
                Dim s = Clone(VLNCM)
                ' Resource quantity is line quantity × norm × coefficient, for example 10 × 2 × 1
                ' = 20, and it is added to the matching price entry's running total.
                s.KhoiLuong = KL.KhoiLuong * s.DM * s.HeSo
                Dim g = (From x In _DGT
                         Where Strs.Eq(x.MaHieu, VLNCM.MaHieu)).FirstOrDefault
                g.KhoiLuong += s.KhoiLuong
                s.DonGia = g.DonGia
                KL.VLNCM.Add(s)
            Next
            KL.ThanhTien = KL.DonGia * KL.KhoiLuong
        Next

        For Each dm In _DGT
            dm.ThanhTien = dm.DonGia * dm.KhoiLuong
        Next

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Function Clone(Of T)(ByVal S As T) As T
        ' Makes a property-by-property copy through reflection. T needs a public parameterless
        ' constructor, and each public property of S needs a same-named property with a public
        ' setter. Values are handed to the setter as read, so reference values such as lists are
        ' passed as the same object.
        Dim s1 = Activator.CreateInstance(GetType(T))
        For Each p1 In S.GetType.GetProperties
            For Each p2 In s1.GetType.GetProperties
                If p2.Name <> p1.Name Then
                    Continue For
                End If
                p2.GetSetMethod.Invoke(s1, {p1.GetGetMethod.Invoke(S, Nothing)})
            Next
        Next
        Return s1
    End Function
End Module
End Namespace
