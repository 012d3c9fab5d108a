' Finds, for each segment of a beam, the beams that support its two ends, and copies the support
' widths onto the segment. Each end point is first matched to a support that ends at the same
' point. Failing that, it is matched to a support whose line passes through the point away from
' that support's own ends.
Imports sxcad.sxCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module TongHopGoiDams
    Sub TimGoiDam(beam As BeamInfor, allbeams As List(Of BeamInfor))
        ' Candidates exclude the beam's own segments, so a segment never picks a sibling as its
        ' support.
        For Each b As BeamInfor In beam.Items
            EDs.Princ(vbLf & beam.Name & " P01/P02=" & EDs.ToXY(b.P01, {b.P02}), "")
            b.G1 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Maths.Eq(x.P01.Dist2d(b.P01), 0, 0.1) OrElse Maths.Eq(x.P02.Dist2d(b.P01), 0, 0.1))
            ' This fallback runs only when no support ends at P01. It accepts a beam whose line
            ' lies within 0.1 of P01 while both of that beam's end points are more than 10 away,
            ' so P01 sits inside its span.
            If b.G1 Is Nothing Then b.G1 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Maths.Eq(TimGiaoCat.MinDist(x.Line, b.P01, False), 0, 0.1) AndAlso x.Line.StartPoint.Dist2d(b.P01) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P01) > 10)
            If b.G1 IsNot Nothing Then
                b.BA = b.G1.B
                b.B1A = b.G1.Dx.ToDouble(0)
                EDs.Princ(beam.Name & " b.G1=" & b.G1.BxH, "")
            Else
                EDs.Princ(beam.Name & " b.G1=null", "")
                b.BA = 2
                b.B1A = 1
            End If
            ' The same two-step search runs for end P02 and fills G2, BB and B1B.
            b.G2 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Maths.Eq(x.P01.Dist2d(b.P02), 0, 0.1) OrElse Maths.Eq(x.P02.Dist2d(b.P02), 0, 0.1))
            If b.G2 Is Nothing Then b.G2 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Maths.Eq(TimGiaoCat.MinDist(x.Line, b.P02, False), 0, 0.1) AndAlso x.Line.StartPoint.Dist2d(b.P02) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P02) > 10)
            If b.G2 IsNot Nothing Then
                b.BB = b.G2.B
                b.B1B = b.G2.Dx.ToDouble(0)
                EDs.Princ(beam.Name & " b.G2=" & b.G2.BxH, "")
            Else
                EDs.Princ(beam.Name & " b.G2=null", "")
                b.BB = 2
                b.B1B = 1
            End If
        Next
    End Sub
End Module
End Namespace
