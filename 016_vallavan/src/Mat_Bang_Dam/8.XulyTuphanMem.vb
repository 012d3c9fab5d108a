' Builds rectangular column records for walls from exported tables keyed by the shortened table
' names, and adds them to the matching floor. Three passes run in order: wall section definitions
' give sizes, area assignments link a story and label to a section, and connectivity rows give
' four corner point names. A wall is placed at the midpoint of two distinct plan corners. Rows
' with a missing floor, point or assignment are skipped, and a missing assignment is also logged.
' All three dictionary keys must be present.
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module ReadWallasColumns
    Public Sub ReadWalls(dic As Dictionary(Of String, List(Of List(Of String))), PTS As List(Of ePoint), ByRef fls As List(Of FloorSumary))
        Dim TietdienTuong = New List(Of ColumnInfor)
        For Each ewh In dic("Wall Property Def - Specified")
            If ewh.Count > 5 Then
                ' B and H both come from column 3 scaled by 1000, so 0.25 becomes 250.
                TietdienTuong.Add(New ColumnInfor With {.Name = ewh(0), .B = Maths.ToDouble(ewh(3), 0) * 1000, .H = Maths.ToDouble(ewh(3), 0) * 1000})
            End If
        Next
        Dim Wall_propframes = New List(Of ColumnInfor)
        For Each ewh In dic("Area Assigns - Sect Prop")
            If ewh.Count > 4 AndAlso ewh(4).ToUpper.Trim = "WALL" Then
                ' Column 3 of an assignment names the section and is matched against definition
                ' names.
                Dim col = TietdienTuong.FirstOrDefault(Function(x) x.Name = ewh(3))
                If col IsNot Nothing Then
                    Wall_propframes.Add(New ColumnInfor With {.Story = ewh(0), .Label = ewh(1), .Name = ewh(2), .B = col.B, .H = col.H, .PropFrame = col.Name})
                Else
                    EDs.Princ("Area Assigns - Sect Prop: not found " & ewh(3), "")
                End If
            End If
        Next
        For Each ewh In dic("Wall Object Connectivity")
            If ewh.Count > 6 Then
                Dim fld = fls.FirstOrDefault(Function(x) x.Name = ewh(1)),
                    ept1 = PTS.FirstOrDefault(Function(x) x.UniqueName = ewh(3)),
                    ept2 = PTS.FirstOrDefault(Function(x) x.UniqueName = ewh(4)),
                    ept3 = PTS.FirstOrDefault(Function(x) x.UniqueName = ewh(5)),
                    ept4 = PTS.FirstOrDefault(Function(x) x.UniqueName = ewh(6))
                ' The assignment must match both the floor's name as story and the row's label.
                Dim cl = Wall_propframes.FirstOrDefault(Function(x) fld IsNot Nothing AndAlso x.Story = fld.Name AndAlso x.Label = ewh(2))
                If cl Is Nothing Then EDs.Princ("Wall Object Connectivity: not found propframes " & ewh(2), "")
                If Not (fld IsNot Nothing AndAlso ept1 IsNot Nothing AndAlso ept2 IsNot Nothing AndAlso ept3 IsNot Nothing AndAlso ept4 IsNot Nothing) OrElse cl Is Nothing Then
                    Continue For
                End If
                Dim p1 = ept1.Location,
                    p2 = If(Maths.Eq(ept1.Location.Dist2d(ept2.Location), 0, 0.001), ept3.Location, ept2.Location),
                    hh = cl.H, bb = p1.Dist2d(p2)
                ' When both ends share X within 0.1, the wall runs along Y, so its length goes to
                ' H and thickness to B. For example, (0,0) to (0,5000) gives H 5000.
                If Maths.Eq(p1.X, p2.X, 0.1) Then
                    hh = p1.Dist2d(p2)
                    bb = cl.B
                End If
                ' Left and Bottom are half sizes, so the rectangle is centred on the midpoint, and
                ' NoZ drops the height.
                Dim c1 = New ColumnInfor With {.Name = "V", .Label = ewh(2), .B = bb, .H = hh, .Left = 0.5 * bb, .Bottom = 0.5 * hh, .Location = p1.MidPointTo(p2, 0.5).NoZ}
                fld.Columns.Add(c1)
            End If
        Next
    End Sub
End Module
End Namespace
