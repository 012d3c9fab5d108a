' Models one beam span from its outline curves and the list of supports, then splits it along X
' into top and bottom reinforcement zones. The constructor matches a support at each end and
' derives the clear span Length by subtracting half of each matched support's width. It then fills
' CacmienTren and CacmienDuoi, which DrawMienChiuluc turns into wide polylines and
' DrawMienChiulucLines turns into grey boxes. The end-zone length can be overridden from the
' shared MyCommands._ShopThepWPF form.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Internal.Calculator
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep
Imports vallavan.sx_List

Namespace Shop_Thep_Dam

Public Class NhipDam
    Private _EndPoint As Point2d

    Public Property Extents As Extents3d
    Public Property StartPoint As Point2d
    Public Property EndPoint As Point2d
        Get
            Return _EndPoint
        End Get
        Private Set(value As Point2d)
            _EndPoint = value
        End Set
    End Property
    Public Property Height As Double
    Public Property Goitrai As Goi
    Public Property Goiphai As Goi
    Public Property Length As Double
    Public Property CacmienTren As List(Of Mienchiuluc)
    Public Property CacmienDuoi As List(Of Mienchiuluc)

    Sub New()

    End Sub

    ''' <summary>
    ''' Neither argument is checked; the combined extents of ls become the span box, and each end
    ''' falls back to a new Goi at a box corner when cacgoi has no match.
    ''' </summary>
    Sub New(cacgoi As List(Of Goi), ls As List(Of Curve))
        Dim ext = ls.GetExtentsAll()
        Dim minp = ext.MinPoint
        Dim maxp = ext.MaxPoint

        'neu ton tai 1 goi o ben trai, thi su dung tam goi la diem dau
        Goitrai = New Goi(minp)
        Goiphai = New Goi(maxp)
        ' Half widths of the matched supports; they stay 0 at an end with no match, so zones there
        ' start at the outline edge.
        Dim bcot1 As Double = 0.0
        Dim bcot2 As Double = 0.0

        ' Only the first support that passes the X test with tolerance 1 is used; later matches
        ' are ignored.
        Dim gt = cacgoi.Where(Function(g) g.Extents.IsPointInsideExtentsXWithTol(minp, 1))
        If gt.Any Then
            Goitrai = gt.First
            bcot1 = Goitrai.Extents.Width / 2
        End If
        Dim gph = cacgoi.Where(Function(g) g.Extents.IsPointInsideExtentsXWithTol(maxp, 1))
        If gph.Any Then
            Goiphai = gph.First

            bcot2 = Goiphai.Extents.Width / 2
        End If

        ' Widens the box in X to reach each support's X value, so StartPoint and EndPoint lie on
        ' the supports rather than only on the curves.
        ext.AddPoint(New Point3d(Goitrai.Xvalue, ext.MinPoint.Y, ext.MinPoint.Z))
        ext.AddPoint(New Point3d(Goiphai.Xvalue, ext.MaxPoint.Y, ext.MaxPoint.Z))
        Extents = ext
        Height = Extents.Height
        Dim pc = Extents.GetCenter

        ' Both points sit at the box's mid height, so their distance is the box width in X.
        StartPoint = New Point2d(Extents.MinPoint.X, pc.Y)
        EndPoint = New Point2d(Extents.MaxPoint.X, pc.Y)
        ' Example: a box from X 0 to 6400 with two 400-wide supports gives 6400 - 200 - 200 =
        ' 6000.
        Length = StartPoint.GetDistanceTo(EndPoint) - bcot1 - bcot2
        '####################################################################
        '########### Khoang nhip tren, L/4 ##################################
        CacmienTren = New List(Of Mienchiuluc)
        ' End zones are made only when both supports report IsCot; otherwise one zone runs face to
        ' face. With Length 6000 the top zones are 200-1700, 1700-4700 and 4700-6200.
        If Goitrai.IsCot And Goiphai.IsCot Then
            Dim kc As Double = Me.Length / 4
            ' With IsNN on and the top spacing text converting to an integer above 1, that integer
            ' replaces 4 as the divisor.
            If MyCommands._ShopThepWPF.IsNN AndAlso
                Not String.IsNullOrEmpty(MyCommands._ShopThepWPF.KhoangBoTri.Text) AndAlso
                Maths.CInt(MyCommands._ShopThepWPF.KhoangBoTri.Text, 0) > 1 Then
                kc = Me.Length / Maths.CInt(MyCommands._ShopThepWPF.KhoangBoTri.Text, 0)
            End If
            ' Rounds to a multiple of 50 using Math.Round's round-half-to-even: Length 6100 gives
            ' 1525, 30.5 rounds to 30, so kc is 1500.
            kc = Math.Round(kc / 50, 0) * 50
            Dim mc = New Mienchiuluc With {.Start = Me.StartPoint.X + bcot1,
                .End = Me.StartPoint.X + bcot1 + kc, .IsMienAm = False}
            Me.CacmienTren.Add(mc)
            mc = New Mienchiuluc With {.Start = Me.StartPoint.X + bcot1 + kc,
                .End = Me.EndPoint.X - kc - bcot2}
            Me.CacmienTren.Add(mc)
            mc = New Mienchiuluc With {.Start = Me.EndPoint.X - kc - bcot2,
                .End = Me.EndPoint.X - bcot2, .IsMienAm = False}
            Me.CacmienTren.Add(mc)
        Else
            Dim mc = New Mienchiuluc With {.Start = Me.StartPoint.X + bcot1,
                .End = Me.EndPoint.X - bcot2}
            Me.CacmienTren.Add(mc)
        End If
        '########### Khoang nhip duoi, L/5 ##################################
        CacmienDuoi = New List(Of Mienchiuluc)
        If Goitrai.IsCot And Goiphai.IsCot Then
            Dim kc As Double = Me.Length / 5
            If MyCommands._ShopThepWPF.IsNN AndAlso
                Not String.IsNullOrEmpty(MyCommands._ShopThepWPF.KhoangBoTriBottom.Text) AndAlso
                Maths.CInt(MyCommands._ShopThepWPF.KhoangBoTriBottom.Text, 0) > 1 Then
                kc = Me.Length / Maths.CInt(MyCommands._ShopThepWPF.KhoangBoTriBottom.Text, 0)
            End If
            kc = Math.Round(kc / 50, 0) * 50
            ' Bottom end zones also carry Start0/End0, which reach the outer box edge, so they are
            ' longer than Start/End by the support's half width.
            Dim mc = New Mienchiuluc With {.Start0 = Me.StartPoint.X,
                .End0 = Me.StartPoint.X + kc + bcot1,
                .Start = Me.StartPoint.X + bcot1,
                .End = Me.StartPoint.X + kc + bcot1}
            Me.CacmienDuoi.Add(mc)
            mc = New Mienchiuluc With {.Start = Me.StartPoint.X + kc + bcot1,
                .End = Me.EndPoint.X - kc - bcot2, .IsMienAm = False}
            Me.CacmienDuoi.Add(mc)
            mc = New Mienchiuluc With {.Start0 = Me.EndPoint.X - kc - bcot2,
                .End0 = Me.EndPoint.X,
                .Start = Me.EndPoint.X - kc - bcot2,
                .End = Me.EndPoint.X - bcot2}
            Me.CacmienDuoi.Add(mc)
        Else
            Dim mc = New Mienchiuluc With {.Start = Me.StartPoint.X + bcot1,
                .End = Me.EndPoint.X - bcot2}
            Me.CacmienDuoi.Add(mc)
        End If
    End Sub

    ''' <summary>
    ''' A positive yvitri draws the top zones, zero or negative the bottom ones, each as a
    ''' constant-width polyline at StartPoint.Y + yvitri; the entities are returned, not added to a
    ''' drawing.
    ''' </summary>
    Public Function DrawMienChiuluc(yvitri As Double, Optional width As Double = 100) As List(Of Polyline)
        Dim ls As New List(Of Polyline)
        Dim y = Me.StartPoint.Y + yvitri
        For Each m In If(yvitri > 0, Me.CacmienTren, Me.CacmienDuoi)
            Dim pl = New Polyline
            pl.AddVertexAt(0, New Point2d(m.Start, y), 0, width, width)
            pl.AddVertexAt(1, New Point2d(m.End, y), 0, width, width)
            pl.ColorIndex = If(m.IsMienAm, 3, 6)
            pl.Layer = "0"
            ls.Add(pl)
        Next
        Return ls
    End Function

    ''' <summary>
    ''' The returned list holds one rectangle for each bottom zone not flagged IsMienAm.
    ''' </summary>
    Public Function DrawMienChiulucLines(e3d As Extents3d,
                                         Optional doffset As Double = 0) As List(Of Entity)
        Dim result As New List(Of Entity)

        Dim yend As Double = e3d.MaxPoint.Y
        Dim lsAll As List(Of Mienchiuluc) = New List(Of Mienchiuluc)
        For Each l In Me.CacmienTren
            If l.IsMienAm = False AndAlso Me.CacmienTren.Count > 1 Then
            Else

                Dim pl As New Polyline()
                pl.AddVertexAt(0, New Point2d(l.Start, Me.Extents.MaxPoint.Y), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(l.Start, yend), 0, 0, 0)
                pl.ColorIndex = 8 'grey
                pl.SetLayer("LA.TRUC")
                pl = pl.Clone

                pl.TransformBy(Matrix3d.Displacement(New Vector3d(l.End - l.Start, 0, 0)))
            End If
        Next
        '#######################################################################
        '# Tinh de duoi
        yend = e3d.MinPoint.Y
        For Each l1 In Me.CacmienDuoi

            If l1.IsMienAm = False Then
                '######### chuoi Infor truc trai,phai ###################
                Dim pl1 = Mat_Bang_Dam.Curves.FromExtents(New Point3d(l1.Start, yend - doffset, 0), New Point3d(l1.End, Me.Extents.MinPoint.Y - doffset, 0))
                pl1.ColorIndex = 8 'grey
                pl1.SetLayer("LA.TRUC")
                result.Add(pl1)
            End If
            If l1.IsMienAm AndAlso Me.CacmienDuoi.Count > 1 Then
            Else

                Dim pl1 As New Polyline()
                pl1.AddVertexAt(0, New Point2d(l1.Start, Me.Extents.MinPoint.Y), 0, 0, 0)
                pl1.AddVertexAt(1, New Point2d(l1.Start, yend), 0, 0, 0)
                pl1.ColorIndex = 8 'grey
                pl1.SetLayer("LA.TRUC")

                pl1 = pl1.Clone
                pl1.TransformBy(Matrix3d.Displacement(New Vector3d(l1.End - l1.Start, 0, 0)))

            End If
        Next

        Return result.ToList
    End Function
End Class

End Namespace
