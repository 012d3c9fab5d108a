' Builds a leader with its annotation as separate entities: one DBText per line of str and a
' polyline made of a short tick, the leader leg and a landing. The landing is sized to the widest
' text line, and the texts are stacked along it. The collection is returned for the caller to add
' to a drawing.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Cot

Module AddLeaders
    Private Const Scale As Double = 1.0

    ''' <summary>
    ''' Tạo đường dẫn đánh dấu
    ''' </summary>
    Public Function NewLeader(ByVal start As Point3d, ByVal second As Point3d, ByVal str As String) As DBObjectCollection
        Dim direct As Vector3d = If(start.X < second.X, Vector3d.XAxis, -Vector3d.XAxis)
        Dim cls As DBObjectCollection = New DBObjectCollection()

        Dim l_tbl As Double = 1
        For Each s In str.Split(vbLf)
            Dim txt_lead = New DBText() With {.TextString = s}
            txt_lead.Height = 250
            txt_lead.SetLayer(LA_DIM)
            txt_lead.SetTextStyle("STEXT")
            txt_lead.WidthFactor = 0.7
            l_tbl = Math.Max(l_tbl, txt_lead.Bounds.Value.MaxPoint.X - txt_lead.Bounds.Value.MinPoint.X)
            txt_lead.ColorIndex = 60
            cls.Add(txt_lead)
        Next

        Dim p1 = start
        Dim p2 = second
        ' The landing runs horizontally away from start, with its length set to the widest text
        ' plus 60.
        Dim p3 = p2 + direct * (l_tbl + 60)
        Dim pa = p1.Polar(p2, 50)
        Dim pp2 = pa.PolarUp(p1.GetAngleTo(p2) + Math.PI / 2, 20)
        Dim pp3 = pa.PolarDown(p1.GetAngleTo(p2) + Math.PI / 2, 20)
        Dim pleft = If(p2.X < p3.X OrElse p2.Y < p3.Y, p2, p3)
        Dim pright = If(p2.X < p3.X OrElse p2.Y < p3.Y, p3, p2)
        Dim vect = pleft.GetVectorTo(pright).GetNormal
        ' The first line of text sits 20 along and 30 to the left of the landing direction, and
        ' each later line is placed 220 lower.
        Dim pa2 = pleft + vect * 20 + vect.RotateBy(Math.PI / 2, Vector3d.ZAxis) * 30
        For Each hc As DBText In cls
            hc.Position = pa2
            hc.Rotation = vect.AngleOnPlane(New Plane())
            pa2 = pa2 - vect.RotateBy(Math.PI / 2, Vector3d.ZAxis) * 220
        Next

        ' The tick starts at whichever of the two points 20 either side of the leg is farther from
        ' the landing end.
        Dim pl = Curves.FromVertexs({If(p3.DistanceTo(pp2) > p3.DistanceTo(pp3), pp2, pp3), p1, p2, p3})
        pl.ColorIndex = 9
        pl.SetLayer(LA_DIM)
        cls.Add(pl)
        Return cls
    End Function

End Module
