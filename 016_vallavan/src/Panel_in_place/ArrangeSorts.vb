' Builds a grid of rectangular panel polylines over the area of a boundary curve, starting from a
' picked edge p1–p2 and laid out in one of four styles. ArrangeByStyle reads the sizes, offset,
' sole spacing and colour from stored settings. It then turns the start edge toward the curve's
' centre and into the region. Next it clones and moves a seed rectangle column by column along the
' edge and row by row across it, stopping each run once a copy's centre leaves an enlarged
' bounding box. The ModifyBySole helpers shift each new row along the edge according to its row
' index, which staggers the joints; a zero shift vector leaves rows unmoved. Every rectangle is a
' new Polyline returned in one DBObjectCollection.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Panel_in_place
Module ArrangeSorts
    ''' <summary>
    ''' The styles ArrangeByStyle handles: Single and Sole take the one-band branch, while Double
    ''' and DSole take the two-band branch.
    ''' </summary>
    Public SupportStyles As List(Of ArrangeStyle) = New List(Of ArrangeStyle) From {ArrangeStyle.Single, ArrangeStyle.Sole, ArrangeStyle.Double, ArrangeStyle.DSole}

    Public Function ArrangeByStyle(Bound_Curve As Curve, p1 As Point3d, p2 As Point3d, astyle As ArrangeStyle) As DBObjectCollection
        Dim pC As Point3dCollection = Curves.Coordinates(Bound_Curve)
        Dim eColl As New DBObjectCollection

        ' The offset is added to every panel size below, so each rectangle grows by Offset0 and
        ' the start corner later moves by half of it.
        Dim Offset0 = Mat_Bang_Dam.Maths.CDouble(Regs.Get("vallaVan\\PIP", "Offset", 0.0), 0.0)
        Dim h1 = CDbl(Regs.Get("vallaVan\\PIP", "H1", 0.6)) + Offset0
        Dim h = CDbl(Regs.Get("vallaVan\\PIP", "Height", 0.6)) + Offset0
        Dim w = CDbl(Regs.Get("vallaVan\\PIP", "Width", 0.6)) + Offset0

        ' Both step lengths must be positive, otherwise the Do While loops below would keep moving
        ' copies by zero and never leave the box.
        If h < 0.001 OrElse w < 0.001 Then Return eColl

        Dim SoleDistance = Regs.Get("vallaVan\\PIP", "SoleDistance", 2.0)
        ' Sole spacing is kept in the range 2 to 4, and anything outside falls back to 2; it is
        ' the number of rows before a stagger repeats.
        If CDbl(SoleDistance) < 2 OrElse CDbl(SoleDistance) > 4 Then SoleDistance = 2
        Dim SoleDistance1 = Regs.Get("vallaVan\\PIP", "SoleDistance1", 2.0)
        If CDbl(SoleDistance1) < 2 OrElse CDbl(SoleDistance1) > 4 Then SoleDistance1 = 2

        Dim MauGach As Integer = 3
        Integer.TryParse(Regs.Get("vallaVan\\PIP", "MauGach", "3"), MauGach)
        ' The colour index is limited to the valid range 1 to 255, with 3 as the fallback.
        If MauGach < 1 OrElse MauGach > 255 Then MauGach = 3

        Dim vn As Vector3d = p1.GetVectorTo(p2)
        Dim v As Vector3d = vn.GetNormal
        Dim k As Double = 1
        ' v is made to point from p1 toward the curve's centre, so columns start growing into the
        ' region; k records the flip.
        If MiddleCenter(Bound_Curve).Dist2d(p1 + v) > MiddleCenter(Bound_Curve).Dist2d(p1 - v) Then
            v = v.RotateBy(PI, Vector3d.ZAxis)
            k = -1
        End If

        ' p2 is replaced so the first panel is exactly w long along v, whatever distance was
        ' picked.
        p2 = p1 + v * w
        Dim vpl As Vector3d = v.RotateBy(PI / 2, Vector3d.ZAxis)
        Dim pm As Point3d = p2 + vpl
        ' A point one unit across from p2 must lie inside the boundary's vertices, otherwise the
        ' across direction vpl is reversed and k flips again.
        If Not Mat_Bang_Dam.Coords.Inside(pm, pC) Then
            vpl = vpl.RotateBy(PI, Vector3d.ZAxis)
            k *= -1
        End If
        If Offset0 > 0.00001 Then
            ' Because w and h already include Offset0, moving the start by half the offset along
            ' both axes spreads the extra size evenly around the panel.
            p1 += 0.5 * Offset0 * v + 0.5 * Offset0 * vpl
            p2 += 0.5 * Offset0 * v + 0.5 * Offset0 * vpl
        End If

        ' An extra margin multiplier comes from the open form's cbTocDo text, falling back to 0
        ' when the form is not open.
        Dim extraLength As Integer = If(MyCommands._LatSanWPF IsNot Nothing, Mat_Bang_Dam.Maths.ToInt(MyCommands._LatSanWPF.cbTocDo.Text, 0), 0)
        ' Search box margin example: SoleDistance 2, extraLength 0, w = h = 0.6 gives Max(5, 4) *
        ' 0.6 = 3 drawing units around the curve's bounds.
        Dim ext3d As Extents3d = Utils.GetOffset(Bound_Curve.Bounds.Value, (Math.Max(5, CDbl(SoleDistance) + 2) + extraLength) * Math.Max(w, h))
        ' Reference line for the row index that the ModifyBySole helpers compute from distance.
        Dim lnF As Line = New Line(p1, p2)

        If astyle = ArrangeStyle.Single OrElse astyle = ArrangeStyle.Sole Then
            ' Sole shifts each row by w / SoleDistance along the edge, e.g. 0.3 for w = 0.6 and
            ' spacing 2; Single uses a zero vector, so rows stay aligned.
            Dim vsole0 As Vector3d = If(astyle <> ArrangeStyle.Single, v * w / SoleDistance, New Vector3d)
            Dim pl0 As Polyline = Curves.FromVertexs({p1, p2, p2 + vpl * h, p1 + vpl * h})
            pl0.ColorIndex = MauGach : pl0.Closed = True

            Dim pl1 As Polyline = pl0.Clone
            ' Outer loop walks columns forward along v, and each column fills rows on both sides
            ' of the seed row.
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * h * k)
                ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * h * k)
                    ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * h * k)
                ' Rows on the opposite side pass -k, so the sole shift runs the mirrored way.
                ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * h * k)
                    ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, v * w)
            Loop

            pl1 = pl0.Clone
            ' The backward walk starts one column behind pl0, so the seed column is not added
            ' twice.
            AddColumnItems.Move(pl1, -v * w)
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * h * k)
                ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * h * k)
                    ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * h * k)
                ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * h * k)
                    ModifyBySole(pl11, lnF, vsole0, h, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, -v * w)
            Loop
        Else
            ' In the two-band styles the first band gets no stagger: a zero vector makes
            ' ModifyBySole return at once.
            SoleDistance = 0
            Dim vsole0 As Vector3d = New Vector3d

            Dim pl0 As Polyline = Curves.FromVertexs({p1, p2, p2 + vpl * h, p1 + vpl * h})
            ' Rows of this band are h tall but step by h + h1, leaving an h1 gap for the second
            ' band, which gets colour 4.
            pl0.ColorIndex = 3 : pl0.Closed = True

            Dim pl1 As Polyline = pl0.Clone
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                    ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                    ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, v * w)
            Loop

            pl1 = pl0.Clone
            AddColumnItems.Move(pl1, -v * w)
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                    ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                    ModifyBySole(pl11, lnF, vsole0, h, h1, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, -v * w)
            Loop

            SoleDistance = SoleDistance1
            ' Only DSole staggers the second band, by w / SoleDistance1 along the edge.
            Dim vsole0_1 As Vector3d = If(astyle <> ArrangeStyle.Double, v * w / SoleDistance, New Vector3d)

            pl0 = Curves.FromVertexs({p1 + vpl * h, p2 + vpl * h, p2 + vpl * (h + h1), p1 + vpl * (h + h1)})
            pl0.ColorIndex = 4 : pl0.Closed = True
            ' The second band sits in the h1 gap above the first band and is shifted once by the
            ' sole vector.
            pl0.TransformBy(Matrix3d.Displacement(vsole0_1)) 'move by sole

            ' Zeroing the vector makes every ModifyBySole1 call below return at once, so all rows
            ' of this band keep only that one initial shift.
            vsole0_1 = New Vector3d
            pl1 = pl0.Clone
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                    ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                    ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, v * w)
            Loop

            pl1 = pl0.Clone
            AddColumnItems.Move(pl1, -v * w)
            Do While pl1.MiddleCenter.Inside(ext3d)
                eColl.Add(pl1)
                Dim pl11 As Polyline = pl1.Clone()
                AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, vpl * (h + h1) * k)
                    ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, k)
                Loop
                pl11 = pl1.Clone
                AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, -k)
                Do While pl11.MiddleCenter.Inside(ext3d)
                    eColl.Add(pl11)
                    pl11 = pl11.Clone
                    AddColumnItems.Move(pl11, -vpl * (h + h1) * k)
                    ModifyBySole1(pl11, lnF, vsole0_1, h, h1, SoleDistance, -k)
                Loop
                pl1 = pl1.Clone
                AddColumnItems.Move(pl1, -v * w)
            Loop

        End If

        Return eColl
    End Function

    ''' <summary>
    ''' Shifts a freshly moved row by vsole * extras, then undoes SoleDistance steps when the row
    ''' index reaches SoleDistance. Each row is cloned from the previous one, so the shifts add up.
    ''' </summary>
    Sub ModifyBySole(pl1 As Polyline, ln0 As Line, vsole As Vector3d, h As Double, SoleDistance As Double, Optional extras As Double = 1.0)
        If vsole.Length <= 0.001 Then Exit Sub
        ' Mod binds looser than /, so this is the row index modulo (SoleDistance + 1). Example: h
        ' = 0.6 and a centre 1.5 from the line give (1.5 - 0.3) / 0.6 = 2, and 2 Mod 3 = 2.
        Dim mcen As Double = (TimGiaoCat.MinDist(pl1.MiddleCenter, ln0, True) - 0.5 * h) / h Mod (SoleDistance + 1)
        AddColumnItems.Move(pl1, vsole * extras)
        ' The 0.1 tolerance absorbs rounding in the distance. With SoleDistance 2 the row from
        ' that example nets vsole - 2 * vsole = -vsole.
        If Maths.Eq(mcen, SoleDistance, 0.1) Then AddColumnItems.Move(pl1, -SoleDistance * vsole * extras)
    End Sub

    Sub ModifyBySole(pl1 As Polyline, ln0 As Line, vsole As Vector3d, h As Double, h1 As Double, SoleDistance As Double, Optional extras As Double = 1.0)
        If vsole.Length <= 0.001 Then Exit Sub
        ' Same index for the first band of the two-band styles, where consecutive rows are h + h1
        ' apart.
        Dim mcen As Double = (TimGiaoCat.MinDist(pl1.MiddleCenter, ln0, True) - 0.5 * h) / (h + h1) Mod (SoleDistance + 1)
        AddColumnItems.Move(pl1, vsole * extras)
        If Maths.Eq(mcen, SoleDistance, 0.1) Then AddColumnItems.Move(pl1, -SoleDistance * vsole * extras)
    End Sub

    Sub ModifyBySole1(pl1 As Polyline, ln0 As Line, vsole As Vector3d, h As Double, h1 As Double, SoleDistance As Double, Optional extras As Double = 1.0)
        If vsole.Length <= 0.001 Then Exit Sub
        ' Second-band rows have centres at h + 0.5 * h1 + n * (h + h1) from the line, so
        ' subtracting that offset leaves the row number n before the Mod.
        Dim mcen As Double = (TimGiaoCat.MinDist(pl1.MiddleCenter, ln0, True) - 0.5 * h1 - h) / (h + h1) Mod (SoleDistance + 1)
        AddColumnItems.Move(pl1, vsole * extras)
        If Maths.Eq(mcen, SoleDistance, 0.1) Then AddColumnItems.Move(pl1, -SoleDistance * vsole * extras)
    End Sub

End Module
End Namespace
