' Builds girder models for the shop drawing from drawing curves and draws their reinforcement zone
' outlines. CreateGiang splits the input curves into vertical and horizontal polylines, groups
' them into supports and spans, and wraps each span in a NhipGiang. The NhipGiang constructors lay
' out top and bottom zones along X from the support widths and the division counts typed in the
' girder window. DrawMienChiulucLines reads those zone lists from every span and turns them into
' closed colour-8 rectangles on layer LA.TRUC above and below the girder, so spans must exist
' before drawing.
Imports vallavan.Mat_Bang_Dam
Imports sxcad.TCVN_gdcv
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Shop_Thep_Dam
Imports vallavan.Shop_Thep_Dam.Modules
Imports vallavan.Shop_Thep_Giang
Imports vallavan.sxBasic
Namespace Shop_Thep_Giang
Public Class NhipGiang
    Inherits NhipDam
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies geometry and supports from an existing span, then rebuilds both zone lists, so the
    ''' source span's own zones are not carried over.
    ''' </summary>
    Public Sub New(source As vallavan.Shop_Thep_Dam.NhipDam)
        Me.Goitrai = source.Goitrai
        Me.Goiphai = source.Goiphai
        Me.Extents = source.Extents
        Me.Height = source.Height
        Me.StartPoint = source.StartPoint
        Me.Length = source.Length
        ' GetProperty returns Nothing when no public property of that name exists, and the
        ' EndPoint copy is then skipped.
        Dim endPointProp As System.Reflection.PropertyInfo = GetType(vallavan.Shop_Thep_Dam.NhipDam).GetProperty("EndPoint")
        If endPointProp IsNot Nothing Then endPointProp.SetValue(Me, source.EndPoint)
        ' Must come after the supports, StartPoint, Length and EndPoint are copied, because every
        ' zone boundary is computed from them.
        RecalcInvertedMien()
    End Sub
    ''' <summary>
    ''' Lays out three top zones (negative, positive, negative) and three bottom zones (positive,
    ''' negative, positive) when both supports are columns; otherwise each list holds one positive
    ''' zone spanning the clear length.
    ''' </summary>
    Private Sub RecalcInvertedMien()
        Dim win = Shop_Thep_Dam.MyCommands._ShopGiangWPF
        ' Half the column width, so zones start at the column face; a support that is not a column
        ' gives 0.
        Dim distGoiTrai As Double = If(sxBasic.VbLanguageExts.IsNN(Me.GoiTrai) AndAlso Me.GoiTrai.IsCot, Me.GoiTrai.Extents.Width * 0.5, 0)
        Dim distGoiPhai As Double = If(sxBasic.VbLanguageExts.IsNN(Me.GoiPhai) AndAlso Me.GoiPhai.IsCot, Me.GoiPhai.Extents.Width * 0.5, 0)
        Me.CacmienTren = New List(Of Mienchiuluc)
        If Me.GoiTrai.IsCot And Me.GoiPhai.IsCot Then
            ' A division count typed in the window is used only when it parses to more than 1;
            ' otherwise the top uses 4.
            Dim div As Integer = If(win IsNot Nothing AndAlso Not String.IsNullOrEmpty(win.KhoangBoTri.Text) AndAlso Maths.CInt(win.KhoangBoTri.Text, 0) > 1, Maths.CInt(win.KhoangBoTri.Text, 0), 4)
            Dim h4 As Double = Me.Length / div
            ' Snaps the end-zone length to a multiple of 50, e.g. Length 6250 / 4 = 1562.5, 1562.5
            ' / 50 = 31.25 rounds to 31, giving 1550.
            h4 = Math.Round(h4 / 50, 0) * 50
            ' With StartPoint.X 0, EndPoint.X 6250, 400-wide columns (offset 200) and h4 1550, the
            ' top zones are 200–1750, 1750–4500 and 4500–6050.
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.StartPoint.X + distGoiTrai + h4, .IsMienAm = True})
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai + h4, .End = Me.EndPoint.X - h4 - distGoiPhai, .IsMienAm = False})
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.EndPoint.X - h4 - distGoiPhai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = True})
        Else
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        End If
        Me.CacmienDuoi = New List(Of Mienchiuluc)
        If Me.GoiTrai.IsCot And Me.GoiPhai.IsCot Then
            ' The bottom count defaults to 5, e.g. 6250 / 5 = 1250, which is already a multiple of
            ' 50.
            Dim div As Integer = If(win IsNot Nothing AndAlso Not String.IsNullOrEmpty(win.KhoangBoTriBottom.Text) AndAlso Maths.CInt(win.KhoangBoTriBottom.Text, 0) > 1, Maths.CInt(win.KhoangBoTriBottom.Text, 0), 5)
            Dim h4 As Double = Me.Length / div
            h4 = Math.Round(h4 / 50, 0) * 50
            ' Start0 and End0 run from the span end point itself, so the outer zone also covers
            ' the column half-width that Start and End leave out.
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start0 = Me.StartPoint.X, .End0 = Me.StartPoint.X + h4 + distGoiTrai, .Start = Me.StartPoint.X + distGoiTrai, .End = Me.StartPoint.X + h4 + distGoiTrai, .IsMienAm = False})
            ' The bottom middle zone is the negative one, the reverse of the top layout.
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + h4 + distGoiTrai, .End = Me.EndPoint.X - h4 - distGoiPhai, .IsMienAm = True})
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start0 = Me.EndPoint.X - h4 - distGoiPhai, .End0 = Me.EndPoint.X, .Start = Me.EndPoint.X - h4 - distGoiPhai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        Else
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        End If
    End Sub
    ''' <summary>
    ''' After the base constructor builds the span from the supports and curves, the zones are laid
    ''' out with the same rules as RecalcInvertedMien.
    ''' </summary>
    Public Sub New(ByVal cacgoi As List(Of Goi), ls As List(Of Curve))
        MyBase.New(cacgoi, ls)
        Dim win = Shop_Thep_Dam.MyCommands._ShopGiangWPF
        Dim distGoiTrai As Double = If(sxBasic.VbLanguageExts.IsNN(Me.GoiTrai) AndAlso Me.GoiTrai.IsCot, Me.GoiTrai.Extents.Width * 0.5, 0)
        Dim distGoiPhai As Double = If(sxBasic.VbLanguageExts.IsNN(Me.GoiPhai) AndAlso Me.GoiPhai.IsCot, Me.GoiPhai.Extents.Width * 0.5, 0)
        Me.CacmienTren = New List(Of Mienchiuluc)
        If Me.GoiTrai.IsCot And Me.GoiPhai.IsCot Then
            Dim div As Integer = If(win IsNot Nothing AndAlso Not String.IsNullOrEmpty(win.KhoangBoTri.Text) AndAlso Maths.CInt(win.KhoangBoTri.Text, 0) > 1, Maths.CInt(win.KhoangBoTri.Text, 0), 4)
            Dim h4 As Double = Me.Length / div
            h4 = Math.Round(h4 / 50, 0) * 50
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.StartPoint.X + distGoiTrai + h4, .IsMienAm = True})
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai + h4, .End = Me.EndPoint.X - h4 - distGoiPhai, .IsMienAm = False})
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.EndPoint.X - h4 - distGoiPhai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = True})
        Else
            Me.CacmienTren.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        End If
        Me.CacmienDuoi = New List(Of Mienchiuluc)
        If Me.GoiTrai.IsCot And Me.GoiPhai.IsCot Then
            Dim div As Integer = If(win IsNot Nothing AndAlso Not String.IsNullOrEmpty(win.KhoangBoTriBottom.Text) AndAlso Maths.CInt(win.KhoangBoTriBottom.Text, 0) > 1, Maths.CInt(win.KhoangBoTriBottom.Text, 0), 5)
            Dim h4 As Double = Me.Length / div
            h4 = Math.Round(h4 / 50, 0) * 50
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start0 = Me.StartPoint.X, .End0 = Me.StartPoint.X + h4 + distGoiTrai, .Start = Me.StartPoint.X + distGoiTrai, .End = Me.StartPoint.X + h4 + distGoiTrai, .IsMienAm = False})
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + h4 + distGoiTrai, .End = Me.EndPoint.X - h4 - distGoiPhai, .IsMienAm = True})
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start0 = Me.EndPoint.X - h4 - distGoiPhai, .End0 = Me.EndPoint.X, .Start = Me.EndPoint.X - h4 - distGoiPhai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        Else
            Me.CacmienDuoi.Add(New Mienchiuluc With {.Start = Me.StartPoint.X + distGoiTrai, .End = Me.EndPoint.X - distGoiPhai, .IsMienAm = False})
        End If
    End Sub
End Class
Public Class GiangBT
    Inherits DamBT
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Returns the closed rectangles marking one set of zones from every span: e3d bounds the drawn
    ''' area vertically, and doffset pushes the rectangles further outward from it.
    ''' </summary>
    Public Function DrawMienChiulucLines(ByVal e3d As Extents3d, Optional doffset As Double = 0) As List(Of Entity)
        ' The hatch checkbox in the settings window picks which zones are drawn; a missing window,
        ' checkbox or undetermined state counts as unchecked.
        Dim soluongquatquang As Boolean = If(Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF Is Nothing OrElse Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.HatchVungCatThep Is Nothing OrElse Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.HatchVungCatThep.IsChecked Is Nothing, False, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.HatchVungCatThep.IsChecked.Value)
        Dim vungcatthep = soluongquatquang
        Dim ent1 = New List(Of Entity)
        Dim ymaxarea As Double = e3d.MaxPoint.Y
        Dim yminarea As Double = e3d.MinPoint.Y
        Dim cacmien As New List(Of Mienchiuluc)
        Dim kq1 As New List(Of Goi)
        ' Collects each distinct support of the spans for the later call to CombineEx0.
        For Each nhip In Me.Danhsachnhip
            If nhip.Goitrai.IsNN AndAlso Not kq1.Contains(nhip.Goitrai) Then kq1.Add(nhip.Goitrai)
            If nhip.Goiphai.IsNN AndAlso Not kq1.Contains(nhip.Goiphai) Then kq1.Add(nhip.Goiphai)

            If Not vungcatthep Then

                For Each m In nhip.CacmienTren
                    If Not m.IsMienAm Then
                        ' Unchecked: each positive top zone becomes a rectangle between the top of
                        ' e3d and the top of the girder, both raised by doffset.
                        Dim pl = Curves.FromExtents2Closed(New Point3d(m.Start, ymaxarea + doffset, 0), New Point3d(m.End, Me.Extents.MaxPoint.Y + doffset, 0))
                        pl.ColorIndex = 8
                        SetLayer(pl, "LA.TRUC")
                        pl.Closed = True
                        ent1.Add(pl)
                    End If
                Next
                ' The positive bottom zones are gathered across all spans and drawn below the
                ' girder further down.
                cacmien.AddRange(nhip.CacmienDuoi.Where(Function(x) Not x.IsMienAm))
            Else
                For Each m In nhip.CacmienDuoi
                    If m.IsMienAm Then
                        ' Checked: the negative bottom zones are drawn below instead, and the
                        ' negative top zones are gathered for drawing above.
                        Dim pl = Curves.FromExtents2Closed(New Point3d(m.Start, yminarea - doffset, 0), New Point3d(m.End, Me.Extents.MinPoint.Y - doffset, 0))
                        pl.ColorIndex = 8
                        SetLayer(pl, "LA.TRUC")
                        pl.Closed = True
                        ent1.Add(pl)
                    End If
                Next
                cacmien.AddRange(nhip.CacmienTren.Where(Function(x) x.IsMienAm))
            End If

        Next
        ' The gathered zones go on the opposite face from the per-span rectangles: below the
        ' girder when unchecked, above it when checked.
        Dim ymax, ymarn4 As Double
        If Not vungcatthep Then
            ymax = yminarea - doffset
            ymarn4 = Me.Extents.MinPoint.Y - doffset
        Else
            ymarn4 = Me.Extents.MaxPoint.Y + doffset
            ymax = ymaxarea + doffset
        End If
        Dim listgoicot As List(Of Goi) = kq1.OrderBy(Function(x) x.Extents.MinPoint.X).ToList
        ' The gathered zones pass through CombineEx0 with the supports ordered by left X before
        ' each result becomes a rectangle.
        For Each i In CombineEx0(cacmien, listgoicot, Goi.Extents)
            Dim p = Curves.FromExtents2Closed(New Point3d(i.Start, ymax, 0), New Point3d(i.End, ymarn4, 0))
            p.ColorIndex = 8
            SetLayer(p, "LA.TRUC")
            p.Closed = True
            ent1.Add(p)
        Next
        ' Xóa các đường thẳng đứng không cắt khối, để vẽ mặt cắt
        Dim Listobject As New List(Of Entity)
        For Each item In ent1
            Dim li = TryCast(item, Curve)
            If Listobject.Contains(item) Then Continue For
            If Not li.IsNN Then Continue For
            ' Finds entities not yet removed whose MiddleCenter lies within the box between this
            ' curve's StartPoint and EndPoint, to a 1e-6 tolerance.
            Dim lit = ent1.Except(Listobject).Where(Function(x) x.MiddleCenter.Inside(li.StartPoint, li.EndPoint, 0.000001)).ToList
            ' When two or more match, all of them are dropped; an entity that is not a Curve never
            ' triggers a drop.
            If lit.Count > 1 Then
                Listobject.AddRange(lit)
            End If
        Next
        DrawMienChiulucLines = ent1.Except(Listobject).ToList
    End Function
    ''' <summary>
    ''' Builds a girder from raw curves; d is the distance used to group vertical lines into
    ''' supports, and cacgoi, when given and not empty, replaces the supports derived from the
    ''' curves.
    ''' </summary>
    Shared Function CreateGiang(ls As List(Of Curve), d As Double, Optional cacgoi As List(Of Goi) = Nothing) As GiangBT
        Dim cacnhip As New List(Of NhipDam)
        Dim lsd As List(Of Polyline) = ExplodeToPolylines(ls)
        Dim lsd_1 As List(Of Polyline) = lsd.Locduongdung
        Dim p3 = lsd_1.OrderBy(Function(x) x.MidPoint.X).ToList
        Dim lsd_2 As List(Of Polyline) = lsd.Locduongngang
        Dim p4 = lsd_2.OrderBy(Function(x) x.Bounds.Value.MinPoint.X).ToList
        Dim allnhips As New List(Of List(Of Curve))
        Dim alldaygois As New List(Of Polyline)
        ' GroupGoiByDist returns the support groups and also fills allnhips with the curves of
        ' each span.
        Dim allgois As List(Of List(Of Polyline)) = DamBT.GroupGoiByDist(Of Polyline)(p3, p4, allnhips, d)
        For Each s In allgois
            For Each gg In s
                If Not alldaygois.Contains(gg) Then alldaygois.Add(gg)
            Next
        Next
        ' With no supports supplied, each polyline group becomes one Goi.
        If cacgoi Is Nothing OrElse cacgoi.Count = 0 Then cacgoi = allgois.Select(Function(ls4 As List(Of Polyline)) New Goi(ls4)).ToList
        For Each s In allnhips
            cacnhip.Add(New NhipGiang(cacgoi, s))
        Next
        ' Spans are ordered left to right by start X before the column list is built.
        cacnhip = cacnhip.OrderBy(Function(l) l.StartPoint.X).ToList
        Dim listgoi As New List(Of Goi)
        For Each sss In cacnhip
            ' A column shared by two adjacent spans is added once.
            If sss.Goitrai.IsNN AndAlso sss.Goitrai.IsCot AndAlso Not listgoi.Contains(sss.Goitrai) Then
                listgoi.Add(sss.Goitrai)
            End If
            If sss.Goiphai.IsNN AndAlso sss.Goiphai.IsCot AndAlso Not listgoi.Contains(sss.Goiphai) Then
                listgoi.Add(sss.Goiphai)
            End If
        Next
        ' The girder's Goi extents cover all vertical polylines; Gois holds only the column
        ' supports found on the spans.
        Return New GiangBT With {.Danhsachnhip = cacnhip, .Goi = New Goi With {.Extents = GetExtentsAll(p3.Cast(Of Curve).ToList)}, .Gois = listgoi}
    End Function
End Class
End Namespace
