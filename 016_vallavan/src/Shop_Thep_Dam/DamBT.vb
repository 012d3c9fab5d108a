' Models a beam as a list of NhipDam spans, with support outlines (Goi) and AutoCAD drawing
' helpers. Create turns raw curves into that model: GroupGoiByDist pairs each span line with a
' copy above it and splits the remaining curves into support groups, and then each span is built
' against those supports. The force-zone properties and DrawMienChiulucLines read the finished
' span list. DrawMienChiulucLines also needs Goi to be set, as Create does.
Imports System.Collections.Generic
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Shop_Thep_Dam
Public Class DamBT


    Public Property Goi As Goi

    Public Property Gois As New List(Of Goi)
    Public Property Nhips As New List(Of NhipInfor)
    Public Property Danhsachnhip As List(Of NhipDam)


    ''' <summary>
    ''' Collects the upper zones span by span, so the result keeps the order of Danhsachnhip.
    ''' </summary>
    Public ReadOnly Property CacMienlucTren As List(Of Mienchiuluc)
        Get
            Dim ls As New List(Of Mienchiuluc)
            For Each n In Danhsachnhip
                ls.AddRange(n.CacmienTren)
            Next
            Return ls
        End Get
    End Property

    Public ReadOnly Property CacMienlucDuoi As List(Of Mienchiuluc)
        Get
            Dim ls As New List(Of Mienchiuluc)
            For Each n In Danhsachnhip
                ls.AddRange(n.CacmienDuoi)
            Next
            Return ls
        End Get
    End Property

    ''' <summary>
    ''' Extents3d is a structure, so ext is a copy and widening it leaves the first span's extents
    ''' unchanged. With no spans, the Goi extents are used, or an empty box if there is no Goi.
    ''' </summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            If Danhsachnhip Is Nothing OrElse Danhsachnhip.Count = 0 Then
                If (Goi IsNot Nothing) Then Return Goi.Extents
                Return New Extents3d
            End If
            Dim ext = Danhsachnhip(0).Extents
            For Each n In Danhsachnhip
                ext.AddExtents(n.Extents)
            Next
            Return ext
        End Get
    End Property



    Public Sub New()
        SL = 1
    End Sub
    ''' <summary>
    ''' Each span is drawn twice, mirrored about zero, at +y1 and at -y1.
    ''' </summary>
    Public Function DrawMienluc(y1 As Double) As List(Of Polyline)
        Dim ls As New List(Of Polyline)
        For Each n In Danhsachnhip
            ls.AddRange(n.DrawMienChiuluc(y1, 100))
            ls.AddRange(n.DrawMienChiuluc(-y1, 100))
        Next
        Return ls
    End Function

    Public Function DrawMienChiulucLines(e3d As Extents3d, Optional doffset As Double = 0) As List(Of Entity)
        ' If the settings window or its checkbox is missing, the null-conditional yields Nothing
        ' and hatching is treated as off.
        Dim bHatch = If(MyCommands._ShopThepSettingsWPF?.HatchVungCatThep?.IsChecked, False)

        Dim Result As New List(Of Entity)

        Dim ytren = e3d.MaxPoint.Y, yduoi = e3d.MinPoint.Y

        Dim cacmienchiuluc As New List(Of Mienchiuluc), cacgoi As New List(Of Goi)

        For Each nhip In Danhsachnhip
            ' Neighbouring spans share supports, so Contains keeps each Goi only once.
            If nhip.Goitrai.IsNN AndAlso Not cacgoi.Contains(nhip.Goitrai) Then cacgoi.Add(nhip.Goitrai)
            If nhip.Goiphai.IsNN AndAlso Not cacgoi.Contains(nhip.Goiphai) Then cacgoi.Add(nhip.Goiphai)
            ' Without hatching, non-negative upper zones are merged. With hatching, negative upper
            ' zones are boxed right away and negative lower zones are merged.
            If Not bHatch Then
                Result.AddRange(nhip.DrawMienChiulucLines(e3d, doffset))
                cacmienchiuluc.AddRange(nhip.CacmienTren.Where(Function(x) x.IsMienAm = False))
            Else
                For Each m In nhip.CacmienTren
                    If m.IsMienAm Then
                        Dim pl = Mat_Bang_Dam.Curves.FromExtents(New Point3d(m.Start, ytren + doffset, 0), New Point3d(m.End, Extents.MaxPoint.Y + doffset, 0))
                        pl.ColorIndex = 8
                        pl.SetLayer("LA.TRUC")
                        pl.Closed = True
                        Result.Add(pl)
                    End If
                Next
                cacmienchiuluc.AddRange(nhip.CacmienDuoi.Where(Function(x) x.IsMienAm))
            End If
        Next
        ' Merged boxes go above e3d up to the beam top when hatching is off, and below e3d down to
        ' the beam bottom when it is on. doffset pushes both edges outward.
        Dim yt = If(Not bHatch, ytren + doffset, yduoi - doffset),
            yd = If(Not bHatch, Extents.MaxPoint.Y + doffset, Extents.MinPoint.Y - doffset)
        ' Supports are sorted by left edge so CombineEx0 receives them in X order.
        cacgoi = cacgoi.OrderBy(Function(x) x.Extents.MinPoint.X).ToList
        For Each m In CombineEx0(cacmienchiuluc, cacgoi, Goi.Extents)
            Dim pl = Mat_Bang_Dam.Curves.FromExtents(New Point3d(m.Start, yt, 0), New Point3d(m.End, yd, 0))
            pl.ColorIndex = 8
            pl.SetLayer("LA.TRUC")
            pl.Closed = True
            Result.Add(pl)

        Next
        Dim ls3new = New List(Of Entity)

        ' Take each curve's start and end points as a box. If two or more entities not yet dropped
        ' have their middle centres inside it, all of them are dropped from the output.
        For Each n In Result
            Dim pl = TryCast(n, Curve)

            If (ls3new.Contains(n)) Then Continue For

            If pl.IsNN Then
                Dim ls = Result.Except(ls3new).Where(Function(p) p.MiddleCenter.Inside(pl.StartPoint, pl.EndPoint)).ToList
                If ls.Count > 1 Then ls3new.AddRange(ls)
            End If
        Next
        Return Result.Except(ls3new).ToList
    End Function

    Public Property TenDam As String

    Public Property SL As Integer

    ''' <summary>
    ''' If no supports are passed, one Goi is built from each curve group that GroupGoiByDist
    ''' returns. The beam's own Goi spans the extents of every curve chosen by Locduongdung, and
    ''' Gois keeps only the supports whose IsCot is true.
    ''' </summary>
    Public Shared Function Create(ls As List(Of Curve), d As Double, Optional cacgoi As List(Of Goi)=Nothing) As DamBT
        Dim ls2 As List(Of Polyline) = ls.ExplodeToPolylines

        Dim lsD = ls2.Locduongdung.OrderBy(Function(x) x.MidPoint.X).ToList
        Dim lsn = ls2.Locduongngang.OrderBy(Function(x) x.Bounds.Value.MinPoint.X).ToList

        Dim lsksNhip As New List(Of List(Of Curve))
        Dim lsGoi As New List(Of Polyline)
        Dim clsn0 = GroupGoiByDist(lsD, lsn, lsksNhip, d)
        For Each l In clsn0
            For Each p In l
                If Not lsGoi.Contains(p) Then lsGoi.Add(p)
            Next
        Next
        If cacgoi Is Nothing OrElse cacgoi.Count = 0 Then
            cacgoi = (From ls4 In clsn0 Select New Goi(ls4)).ToList
        End If
        Dim lsNhip As New List(Of NhipDam)
        Dim ls3 = lsksNhip
        For Each l In ls3
            lsNhip.Add(New NhipDam(cacgoi, l))
        Next
        ' Spans are built in the order their curves were found, so they are sorted here by start
        ' X.
        lsNhip = lsNhip.OrderBy(Function(l) l.StartPoint.X).ToList
        Dim lscot As New List(Of Goi)

        For Each n In lsNhip
            If n.Goitrai.IsNN AndAlso n.Goitrai.IsCot AndAlso Not lscot.Contains(n.Goitrai) Then lscot.Add(n.Goitrai)
            If n.Goiphai.IsNN AndAlso n.Goiphai.IsCot AndAlso Not lscot.Contains(n.Goiphai) Then lscot.Add(n.Goiphai)
        Next

        Dim d1 = New DamBT With {.Danhsachnhip = lsNhip,
                            .Goi = New Goi With {.Extents = lsD.GetExtents},
                            .Gois = lscot}


        Return d1
    End Function

    ''' <summary>
    ''' cvs should be ordered by X. Each curve in ls3 that has no curve below its middle starts a
    ''' span. That span claims every unclaimed cvs curve left of its middle. For example, with
    ''' supports at X 0, 5000 and 10000 and span lines centred at 2500 and 7500, the groups are {0},
    ''' {5000} and then {10000} as the leftovers.
    ''' </summary>
    Public Shared Function GroupGoiByDist(Of T As Curve)(cvs As List(Of T), ls3 As List(Of T), ByRef ls3new As List(Of List(Of Curve)), Optional mindist As Double = 500) As List(Of List(Of T))
        ' The 700 default is replaced by the H field of the KLDam window when that value is above
        ' 10.
        Dim h = 700.0
        If MyCommands._KLDamWPF.IsNN AndAlso MyCommands._KLDamWPF.H.Text.CDouble > 10 Then h = MyCommands._KLDamWPF.H.Text.CDouble


        Dim biggroups As New List(Of List(Of T))
        Dim cls = New List(Of T)
        For Each n In ls3
            ' A curve more than 1 unit below, covering this middle X, means this curve is not the
            ' lowest one there, so it is skipped.
            Dim n2 = ls3.FirstOrDefault(Function(x) x.MiddleCenter.Y < n.MiddleCenter.Y - 1 AndAlso n.MiddleCenter.X.Inside(x.StartPoint.X, x.EndPoint.X))
            If (n2.IsNN) Then Continue For

            Dim ls4 = cvs.Except(cls).Where(Function(x) x.MiddleCenter.X < n.MiddleCenter.X - 1).ToList


            Dim ksNhip = (TryCast(n, Curve)).ConvertToList

            n2 = ls3.FirstOrDefault(Function(x) x.MiddleCenter.Y > n.MiddleCenter.Y + 1 AndAlso n.MiddleCenter.X.Inside(x.StartPoint.X, x.EndPoint.X))
            ' The span's second curve is a copy moved to the curve above when one exists,
            ' otherwise a copy lifted by h.
            If n2.IsNN Then
                Dim clsn = CType(n.Clone, Curve)
                AddDims.Move(clsn, n2.MiddleCenter)
                ksNhip.Add(clsn)
            Else
                Dim clsn = CType(n.Clone, Curve)
                AddColumnItems.Move(clsn, New Vector3d(0, h, 0))
                ksNhip.Add(clsn)
            End If
            ls3new.Add(ksNhip)

            cls.AddRange(ls4)

            biggroups.Add(ls4)

        Next

        ' Curves to the right of the last span form one final group, added only when it is not
        ' empty.
        Dim ls5 = cvs.Except(cls).ToList
        If ls5.Count > 0 Then biggroups.Add(ls5)
        Return biggroups
    End Function


End Class
End Namespace
