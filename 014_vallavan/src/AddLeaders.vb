' Builds leader annotation entities without adding them to any database. Each line-feed-separated
' piece of str becomes a DBText, and the widest one sets the length of a horizontal shelf drawn
' from second. A polyline then runs from a tick point near start, through start and second, to the
' shelf end, and is returned last in the collection after the texts.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib

Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface
Module AddLeaders
    Const Scale As Double = 1

    Public Function NewLeader(start As Point3d, second As Point3d, str As String) As DBObjectCollection
        Dim bsx = If(start.X < second.X, Vector3d.XAxis, -Vector3d.XAxis)
        Dim dic As New DBObjectCollection

        Dim w As Double = Scale * 1
        For Each s As String In str.Split(Chr(10))
            Dim text As New DBText With {.TextString = s, .Height = 250}
            text.SetLayer("LA.DIM")
            text.SetTextStyle("S.STEXT")
            text.WidthFactor = 0.7
            w = Math.Max(w, text.Bounds.Value.MaxPoint.X - text.Bounds.Value.MinPoint.X)
            text.ColorIndex = 60
            dic.Add(text)
        Next
        Dim pt1 As Point3d = start
        Dim pt2 As Point3d = second
        ' The shelf extends from second in the direction away from start, 60 longer than the
        ' widest text. For example, start (0,0) and second (1000,500) give pt3 = (1060 + w, 500).
        Dim pt3 As Point3d = pt2 + bsx * (w + 60)
        Dim ph11 As Point3d = Coords.Polar(pt1, pt2, 50)

        Dim ph12 As Point3d = Coords.PolarUp(ph11, pt1.GetAngleTo(pt2) + PI / 2, 20)
        Dim ph13 As Point3d = Coords.PolarDown(ph11, pt1.GetAngleTo(pt2) + PI / 2, 20)

        ' pt3 shares pt2's Y, so this swap depends only on whether the shelf runs left, and it
        ' keeps v pointing in +X so the text always reads left to right.
        Dim ph21 = If(pt2.X >= pt3.X AndAlso pt2.Y >= pt3.Y, pt3, pt2)
        Dim ph22 = If(pt2.X >= pt3.X AndAlso pt2.Y >= pt3.Y, pt2, pt3)
        Dim v = ph21.GetVectorTo(ph22).GetNormal
        Dim s0 As Point3d = ph21 + v * 20 + v.RotateBy(PI / 2, Vector3d.ZAxis) * 30
        For Each t As DBText In dic
            t.Position = s0
            t.Rotation = v.AngleOnPlane(New Plane)
            ' Each following line is placed 220 further to the right-hand side of the shelf
            ' direction, which for a +X shelf means below the previous one.
            s0 -= v.RotateBy(PI / 2, Vector3d.ZAxis) * 220
        Next
        ' Of the two points offset 20 to either side near start, the one farther from pt3 begins
        ' the polyline.
        Dim dl = Curves.FromVertexs(If(pt3.DistanceTo(ph12) > pt3.DistanceTo(ph13), ph12, ph13), pt1, pt2, pt3)
        dl.ColorIndex = 9
        dl.SetLayer("LA.DIM")

        dic.Add(dl)
        Return dic
    End Function
End Module
