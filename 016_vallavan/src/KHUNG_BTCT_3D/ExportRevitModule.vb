' Serialises the frame model into one JSON text with three arrays: grids, levels, and elements
' (columns, beams and slabs). The user picks a `.srvt` path for it. Level elevations are
' accumulated in `AxesZ` order, and every element is placed at the base elevation of its story
' looked up by story id. Every number goes through `DStr` and every name through `Esc` as the JSON
' is assembled by string interpolation. `GetBeamXY` turns axis references into beam end points.
' Nothing is written if the save dialog is cancelled.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Windows

Namespace KHUNG_BTCT_3D
Module ExportRevitModule

    Private Function DStr(val As Double) As String
        ' Numbers are rounded to one decimal and formatted with the invariant culture, so the
        ' decimal separator is always "." whatever the machine's locale. `Math.Round` rounds
        ' halves to even, so 0.25 becomes "0.2" and 1234.56 becomes "1234.6".
        Return Math.Round(val, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Esc(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        ' Backslashes must be escaped before quotes; otherwise the backslash added in front of
        ' each quote would itself be doubled. Null or empty input yields "".
        Return s.Replace("\", "\\").Replace("""", "\""")
    End Function

    ''' <summary>
    ''' Xuat toan bo mo hinh ra BIM JSON
    ''' </summary>
    Public Sub ExportToRevit(grid As GridSystem, members As MemberCollection,
                              slabs As SlabCellCollection)

        ' ── 1. Build story elevation dictionary ──
        Dim storyZ As New Dictionary(Of String, Double)
        ' Each story's base elevation is the sum of the heights below it. For example, heights of
        ' 3600 and 3300 give Z values of 0 and 3600, and the roof ends up at 6900.
        Dim storyH As New Dictionary(Of String, Double)
        Dim curZ As Double = 0
        For Each ax In grid.AxesZ
            storyZ(ax.Id) = curZ
            storyH(ax.Id) = ax.StoryHeight
            curZ += ax.StoryHeight
        Next
        ' Roof level on top of the last story
        storyZ("Mái") = curZ
        ' The roof level has no height of its own; it only marks the top elevation.
        storyH("Mái") = 0

        ' ── 2. Grid extents ──
        Dim maxX As Double = If(grid.AxesX.Count > 0, grid.AxesX.Last().Coordinate, 5000)
        Dim maxY As Double = If(grid.AxesY.Count > 0, grid.AxesY.Last().Coordinate, 5000)

        ' ── 3. Grid Lines JSON ──
        Dim gridJsons As New List(Of String)
        If grid.GridLines.Count > 0 Then
            For Each line As GridLine In grid.GridLines
                gridJsons.Add($"{{""Name"":""{Esc(line.Name)}"",""X1"":{DStr(line.X1)},""Y1"":{DStr(line.Y1)},""X2"":{DStr(line.X2)},""Y2"":{DStr(line.Y2)}}}")
            Next
        Else
            ' Without explicit grid lines, each axis is drawn as a line running 3000 past both 0
            ' and the opposite extent.
            For Each ax As GridAxis In grid.AxesX
                gridJsons.Add($"{{""Name"":""{Esc(ax.Name)}"",""X1"":{DStr(ax.Coordinate)},""Y1"":{DStr(-3000)},""X2"":{DStr(ax.Coordinate)},""Y2"":{DStr(maxY + 3000)}}}")
            Next
            For Each ay As GridAxis In grid.AxesY
                gridJsons.Add($"{{""Name"":""{Esc(ay.Name)}"",""X1"":{DStr(-3000)},""Y1"":{DStr(ay.Coordinate)},""X2"":{DStr(maxX + 3000)},""Y2"":{DStr(ay.Coordinate)}}}")
            Next
        End If

        ' ── 3.5. Level JSON ──
        Dim levelJsons As New List(Of String)
        For Each az As GridAxis In grid.AxesZ
            levelJsons.Add($"{{""Name"":""{Esc(az.Name)}"",""Z"":{DStr(storyZ(az.Id))}}}")
        Next
        ' The roof level is appended last, at the accumulated top elevation.
        levelJsons.Add($"{{""Name"":""Mái"",""Z"":{DStr(curZ)}}}")

        ' ── 4. Element JSON ──
        Dim elementJsons As New List(Of String)

        ' 4a. Columns (Rectangular)
        For Each col As Member In members.Members
            If Not col.IsActive OrElse col.Type <> MemberType.Column Then Continue For
            ' Members with a width or depth below 1 are skipped, as are members whose story is not
            ' a known level.
            If col.B < 1 OrElse col.H < 1 Then Continue For

            Dim sid As String = col.StoryId
            If Not storyZ.ContainsKey(sid) Then Continue For

            ' Derive X, Y from UseAbsolutePos or Grid Axis intersection
            Dim colX As Double, colY As Double
            ' In grid mode, the start axis id is looked up among the X axes and the end axis id
            ' among the Y axes. If either is missing, the column is dropped.
            If col.UseAbsolutePos Then
                colX = col.PosX1
                colY = col.PosY1
            Else
                Dim ax = grid.AxesX.FirstOrDefault(Function(a) a.Id = col.AxisIdStart)
                Dim ay = grid.AxesY.FirstOrDefault(Function(a) a.Id = col.AxisIdEnd)
                If ax Is Nothing OrElse ay Is Nothing Then Continue For
                colX = ax.Coordinate
                colY = ay.Coordinate
            End If

            Dim cz As Double = storyZ(sid)
            ' The column spans its full story height, from the story's base elevation.
            Dim ch As Double = storyH(sid)
            elementJsons.Add($"{{""Type"":""Column"",""Name"":""{Esc(col.Name)}"",""B"":{DStr(col.B)},""H"":{DStr(col.H)},""X"":{DStr(colX)},""Y"":{DStr(colY)},""Z"":{DStr(cz)},""Z_Length"":{DStr(ch)}}}")
        Next

        ' 4b. Beams
        For Each beam As Member In members.Members
            If Not beam.IsActive OrElse beam.Type <> MemberType.Beam Then Continue For
            If beam.B < 1 OrElse beam.H < 1 Then Continue For
            If Not storyZ.ContainsKey(beam.StoryId) Then Continue For

            Dim bx1 As Double = 0, by1 As Double = 0, bx2 As Double = 0, by2 As Double = 0
            If beam.UseAbsolutePos Then
                bx1 = beam.PosX1
                by1 = beam.PosY1
                bx2 = beam.PosX2
                by2 = beam.PosY2
            Else
                ' If the axis references cannot be resolved, the beam is left out of the export.
                If Not GetBeamXY(beam, grid, bx1, by1, bx2, by2) Then Continue For
            End If

            ' The beam is given its story's base elevation.
            Dim bz As Double = storyZ(beam.StoryId)
            elementJsons.Add($"{{""Type"":""Beam"",""Name"":""{Esc(beam.Name)}"",""B"":{DStr(beam.B)},""H"":{DStr(beam.H)},""X1"":{DStr(bx1)},""Y1"":{DStr(by1)},""X2"":{DStr(bx2)},""Y2"":{DStr(by2)},""Z"":{DStr(bz)}}}")
        Next

        ' 4c. Slabs
        For Each slab As SlabCell In slabs.Cells
            ' Slabs that are inactive, or thinner than 1, are skipped.
            If Not slab.IsActive OrElse slab.Thickness < 1 Then Continue For
            If Not storyZ.ContainsKey(slab.StoryId) Then Continue For

            Dim sz As Double = storyZ(slab.StoryId)

            Dim sX As Double
            Dim sY As Double
            Dim sPoints As String

            ' A polygon needs at least three vertices. Its reference point is the plain average of
            ' the vertices, not the area centroid.
            If slab.PolyX.Count >= 3 Then
                Dim ptsList As New List(Of String)
                For i As Integer = 0 To slab.PolyX.Count - 1
                    ptsList.Add($"{{""X"":{DStr(slab.PolyX(i))},""Y"":{DStr(slab.PolyY(i))}}}")
                Next
                sPoints = "[" & String.Join(",", ptsList) & "]"
                sX = slab.PolyX.Average()
                sY = slab.PolyY.Average()
            Else
                Dim ax1 = grid.AxesX.FirstOrDefault(Function(a) a.Id = slab.AxisX1Id)
                Dim ax2 = grid.AxesY.FirstOrDefault(Function(a) a.Id = slab.AxisY1Id)
                If ax1 Is Nothing OrElse ax2 Is Nothing Then Continue For
                Dim idxX = grid.AxesX.IndexOf(ax1)
                Dim idxY = grid.AxesY.IndexOf(ax2)
                ' The cell spans from the given axes to the next ones, so a slab that starts on
                ' the last X or last Y axis has no cell and is skipped.
                If idxX + 1 >= grid.AxesX.Count OrElse idxY + 1 >= grid.AxesY.Count Then Continue For

                Dim ax2x = grid.AxesX(idxX + 1)
                Dim ax2y = grid.AxesY(idxY + 1)

                Dim x1 = ax1.Coordinate
                Dim x2 = ax2x.Coordinate
                Dim y1 = ax2.Coordinate
                Dim y2 = ax2y.Coordinate

                sX = (x1 + x2) / 2.0
                sY = (y1 + y2) / 2.0
                ' Corners are listed in order around the cell: (x1,y1), (x2,y1), (x2,y2), (x1,y2).
                sPoints = $"[{{""X"":{DStr(x1)},""Y"":{DStr(y1)}}},{{""X"":{DStr(x2)},""Y"":{DStr(y1)}}},{{""X"":{DStr(x2)},""Y"":{DStr(y2)}}},{{""X"":{DStr(x1)},""Y"":{DStr(y2)}}}]"
            End If

            elementJsons.Add($"{{""Type"":""Slab"",""Name"":""{Esc(slab.Name)}"",""Thickness"":{DStr(slab.Thickness)},""X"":{DStr(sX)},""Y"":{DStr(sY)},""Z"":{DStr(sz)},""Points"":{sPoints}}}")
        Next

        ' ── 5. Build final JSON ──
        Dim sb As New StringBuilder()
        ' An empty list still produces a valid empty array, because only whitespace is written
        ' between its brackets.
        sb.AppendLine("{")
        sb.AppendLine("  ""Grids"": [")
        sb.AppendLine("    " & String.Join("," & vbCrLf & "    ", gridJsons))
        sb.AppendLine("  ],")
        sb.AppendLine("  ""Levels"": [")
        sb.AppendLine("    " & String.Join("," & vbCrLf & "    ", levelJsons))
        sb.AppendLine("  ],")
        sb.AppendLine("  ""Elements"": [")
        sb.AppendLine("    " & String.Join("," & vbCrLf & "    ", elementJsons))
        sb.AppendLine("  ]")
        sb.Append("}")

        ' ── 6. Save ──
        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        ' The filter limits the dialog to the `.srvt` extension.
        dlg.Filter = "VALLAVAN BIM Data (*.srvt)|*.srvt"
        dlg.Title = "Xuất mô hình KHUNG_BTCT_3D sang Revit"
        dlg.FileName = "KHUNG_BTCT_3D_Revit.srvt"
        ' `ShowDialog` returns a nullable Boolean; a cancel or close gives False, so no file is
        ' written and no message is shown.
        If dlg.ShowDialog() = True Then
            File.WriteAllText(dlg.FileName, sb.ToString(), Encoding.UTF8)
            System.Windows.MessageBox.Show($"Xuất thành công {elementJsons.Count} cấu kiện → {Path.GetFileName(dlg.FileName)}",
                          "Xuất Revit", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Xac dinh toa do XY cua dam tu Grid Axis
    ''' </summary>
    Private Function GetBeamXY(mem As Member, grid As GridSystem,
                                ByRef x1 As Double, ByRef y1 As Double,
                                ByRef x2 As Double, ByRef y2 As Double) As Boolean
        ' The outputs are zeroed first, so a False result always leaves them at 0.
        x1 = 0 : y1 = 0 : x2 = 0 : y2 = 0

        ' The perpendicular axis decides the direction. If its id is among the Y axes, the beam
        ' runs along X at that Y. If it is among the X axes, the beam runs along Y.
        Dim isHorizontal As Boolean = grid.AxesY.Any(Function(a) a.Id = mem.AxisIdPerp)   ' dam ngang: theo truc Y
        Dim isVertical As Boolean = grid.AxesX.Any(Function(a) a.Id = mem.AxisIdPerp)     ' dam dung: theo truc X

        ' If the id matches axes in both lists, the horizontal case is taken.
        If isHorizontal Then
            ' Truc Y = perpendicular axis, X = start/end axes
            Dim axP = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
            Dim axS = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
            Dim axE = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
            If axP Is Nothing OrElse axS Is Nothing OrElse axE Is Nothing Then Return False
            x1 = axS.Coordinate : y1 = axP.Coordinate
            x2 = axE.Coordinate : y2 = axP.Coordinate
        ElseIf isVertical Then
            ' Truc X = perpendicular axis, Y = start/end axes
            Dim axP = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
            Dim axS = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
            Dim axE = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
            If axP Is Nothing OrElse axS Is Nothing OrElse axE Is Nothing Then Return False
            x1 = axP.Coordinate : y1 = axS.Coordinate
            x2 = axP.Coordinate : y2 = axE.Coordinate
        Else
            ' If the perpendicular id matches no axis, the orientation is unknown and the beam is
            ' rejected.
            Return False
        End If

        Return True
    End Function

End Module
End Namespace
