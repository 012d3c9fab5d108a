' For every segment of a beam, finds the beam supporting each of its two end points among all
' beams except the beam's own segments. It then copies that support's B and Dx into the segment.
' An end first matches a beam with an endpoint within 0.1 of it. If none is found, it matches a
' beam whose line passes within 0.1 while both of that beam's endpoints lie more than 10 away.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Module TongHopGoiDams

    Sub TimGoiDam(beam As BeamInfor, allbeams As List(Of BeamInfor))
        For Each b In beam.Items
            Princ(vbLf & beam.Name & " P01/P02=" & ToXY(b.P01, b.P02))
            ' Except removes the beam's own items, so its own segments are not matched as
            ' supports.
            b.G1 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Eq(x.P01.Dist2d(b.P01), 0, 0.1) OrElse Eq(x.P02.Dist2d(b.P01), 0, 0.1))
            If b.G1 Is Nothing Then
                ' Example: a beam whose line passes 0.05 from P01, with its ends 500 and 800 away,
                ' matches; one with an end 5 away does not.
                b.G1 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Eq(x.Line.MinDist(b.P01), 0, 0.1) AndAlso x.Line.StartPoint.Dist2d(b.P01) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P01) > 10)
            End If
            If b.G1 IsNot Nothing Then
                b.BA = b.G1.B
                b.B1A = ToDouble(b.G1.Dx, 0)
                Princ(beam.Name & " b.G1=" & b.G1.BxH)
            Else
                Princ(beam.Name & " b.G1=null")
                ' When no support is found, defaults of 2 for width and 1 for offset are used.
                b.BA = 2 : b.B1A = 1
            End If


            ' The same two-step search, repeated for the P02 end.
            b.G2 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Eq(x.P01.Dist2d(b.P02), 0, 0.1) OrElse Eq(x.P02.Dist2d(b.P02), 0, 0.1))
            If b.G2 Is Nothing Then
                b.G2 = allbeams.Except(beam.Items).FirstOrDefault(Function(x) Eq(x.Line.MinDist(b.P02), 0, 0.1) AndAlso x.Line.StartPoint.Dist2d(b.P02) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P02) > 10)
            End If
            If b.G2 IsNot Nothing Then
                b.BB = b.G2.B
                b.B1B = ToDouble(b.G2.Dx, 0)
                Princ(beam.Name & " b.G2=" & b.G2.BxH)
            Else
                Princ(beam.Name & " b.G2=null")
                b.BB = 2 : b.B1B = 1
            End If


        Next
    End Sub

End Module
End Namespace
