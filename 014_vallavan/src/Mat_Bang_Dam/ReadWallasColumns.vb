' Turns wall tables into rectangular column entries on each floor. The tables arrive as rows of
' string cells keyed by table name. First the wall section properties are read. Then each area
' with a WALL section is matched to one of them by name. Last, each wall connectivity row gives
' its corner point names, which are looked up in PTS to place a column at the wall's plan midpoint
' on the floor named in that row. Unmatched properties or walls are reported through Princ and
' skipped.
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Module ReadWallasColumns

    Public Sub ReadWalls(dic As Dictionary(Of String, List(Of List(Of String))), PTS As List(Of ePoint), ByRef fls As List(Of FloorSumary))
        'get wall property
        Dim wall_prop As New List(Of ColumnInfor)
        ' A missing key makes the dictionary throw KeyNotFoundException.
        For Each Item In dic("Wall Property Def - Specified")
            If Item.Count > 5 Then
                wall_prop.Add(New ColumnInfor With {.Name = Item(0), .B = ToDouble(Item(3), 0) * 1000, .H = ToDouble(Item(3), 0) * 1000})
            End If
        Next

        'get walls @propertyframe=wall_prop
        Dim columns As New List(Of ColumnInfor)
        For Each Item In dic("Area Assigns - Sect Prop")
            Dim AreaRow = Item
            ' Cell 4 holds the section type and is compared trimmed and upper-cased. Cells 0–3
            ' hold story, label, name and property name.
            If AreaRow.Count > 4 AndAlso AreaRow(4).ToUpper.Trim = "WALL" Then
                Dim wall = wall_prop.FirstOrDefault(Function(x) x.Name = AreaRow(3))
                If wall IsNot Nothing Then
                    columns.Add(New ColumnInfor With {.Story = AreaRow(0), .Label = AreaRow(1), .Name = AreaRow(2),
                                                      .B = wall.B, .H = wall.H, .PropFrame = wall.Name})
                Else
                    Princ("Area Assigns - Sect Prop: not found " & AreaRow(3), "")
                End If

            End If
        Next

        'them toa do cot v vao vi tri wall
        For Each Item In dic("Wall Object Connectivity")
            Dim ConnectRow = Item
            If ConnectRow.Count > 6 Then
                Dim Floor = fls.FirstOrDefault(Function(x) x.Name = ConnectRow(1))
                Dim pt1 = PTS.FirstOrDefault(Function(x) x.UniqueName = ConnectRow(3))
                Dim pt2 = PTS.FirstOrDefault(Function(x) x.UniqueName = ConnectRow(4))
                Dim pt3 = PTS.FirstOrDefault(Function(x) x.UniqueName = ConnectRow(5))
                Dim pt4 = PTS.FirstOrDefault(Function(x) x.UniqueName = ConnectRow(6))
                ' When Floor is Nothing, the lambda is false for every entry, so cot becomes
                ' Nothing.
                Dim cot = columns.FirstOrDefault(Function(x) Floor IsNot Nothing AndAlso x.Story = Floor.Name AndAlso x.Label = ConnectRow(2))
                If cot Is Nothing Then Princ("Wall Object Connectivity: not found propframes " & ConnectRow(2), "")
                If Floor IsNot Nothing AndAlso pt1 IsNot Nothing AndAlso pt2 IsNot Nothing AndAlso pt3 IsNot Nothing AndAlso pt4 IsNot Nothing _
                    AndAlso cot IsNot Nothing Then
                    Dim P11 = pt1.Location
                    ' Two wall corners can share one plan position within 0.001. In that case pt3
                    ' is used as the second corner instead.
                    Dim P22 = If(Eq(pt1.Location.Dist2d(pt2.Location), 0, 0.001), pt3.Location, pt2.Location)
                    Dim H = cot.H, B = P11.Dist2d(P22)

                    ' Example: P11=(0,0) and P22=(3000,0) give B=3000 and H=cot.H. P11=(0,0) and
                    ' P22=(0,4000) share X, so H=4000 and B=cot.B.
                    If Eq(P11.X, P22.X, 0.1) Then
                        H = P11.Dist2d(P22)
                        B = cot.B
                    End If
                    Dim vaodam = New ColumnInfor With {.Name = "V", .Label = ConnectRow(2),
                                                       .B = B, .H = H, .Left = 0.5 * B, .Bottom = 0.5 * H,
                                                       .Location = P11.MidPointTo(P22, 0.5).NoZ}
                    Floor.Columns.Add(vaodam)
                End If
            End If
        Next

    End Sub

End Module
End Namespace
