' Pushes a building model of stories, grid, columns, beams and slab cells into a running ETABS
' model through its API. ExportToEtabs drives the whole export. It gets the model from
' EtabsConnectionService and derives story base elevations from AxesZ. It then sends stories, grid
' lines, material and sections before creating any frame or area objects, and finishes with a view
' refresh and a count summary. Objects refer to sections only by name, so the names
' ExportSectionsFromMembers builds must match the names the column, beam and slab loops build, and
' their skip filters must agree.
Imports System.Windows
Imports ETABSv1
Imports vallavan.ETABS

Namespace KHUNG_BTCT_3D
Module ExportEtabsModule

    ''' <summary>
    ''' Main entry: Export stories + grid + members (columns/beams) + slabs to ETABS.
    ''' Columns and beams are created as frames, slabs as areas.
    ''' Materials and sections are also defined automatically.
    ''' A summary message is shown at the end.
    ''' </summary>
    Public Sub ExportToEtabs(grid As GridSystem, members As MemberCollection, slabs As SlabCellCollection)
        ' With no model connection the export ends silently and nothing is created.
        Dim mySapModel = EtabsConnectionService.GetSapModel()
        If mySapModel Is Nothing Then Return

        ' --- 1. Export Story Definitions ---
        Dim storyElevations As New Dictionary(Of String, Double)
        ' Both maps are keyed by the Z axis Id, while the stories sent to ETABS use the axis Name.
        Dim storyHeights As New Dictionary(Of String, Double)
        ' Each story's base elevation is the sum of the heights listed before it, e.g. heights
        ' 3600 and 3300 give bases 0 and 3600 and a roof at 6900.
        Dim currentElevation As Double = 0
        For Each gzAx In grid.AxesZ
            storyElevations(gzAx.Id) = currentElevation
            storyHeights(gzAx.Id) = gzAx.StoryHeight
            currentElevation += gzAx.StoryHeight
        Next

        ' Export The roof
        storyElevations("Mái") = currentElevation
        ' The roof key lets members and slabs whose StoryId is "Mái" sit at the top elevation; it
        ' has zero height.
        storyHeights("Mái") = 0

        Dim storyItems As New List(Of TangItem)
        For Each gzAx In grid.AxesZ
            Dim item As New TangItem()
            item.STT = gzAx.Name
            item.HTang = gzAx.StoryHeight.ToString(Globalization.CultureInfo.InvariantCulture)
            ' CaoDo is the story's top level, e.g. the second story gives 3600 + 3300 = 6900;
            ' invariant culture keeps a dot as the decimal separator whatever the OS locale.
            item.CaoDo = (storyElevations(gzAx.Id) + gzAx.StoryHeight).ToString(Globalization.CultureInfo.InvariantCulture)
            storyItems.Add(item)
        Next
        ' The roof is not in storyItems, because this list is built only from AxesZ.
        EtabsExportService.ExportStories(storyItems)

        ' --- 2. Export Grid Definitions ---
        ExportGridsToEtabs(mySapModel, grid)

        ' --- 3. Define Materials ---
        EtabsExportService.ExportMaterial(mySapModel, "B25")

        ' --- 4. Define Sections (auto-detect from members) ---
        ExportSectionsFromMembers(mySapModel, members, slabs)

        ' --- 5. Export Columns (vertical frames) ---
        Dim colCount As Integer = 0
        For Each mem In members.Members
            If Not mem.IsActive OrElse mem.Type <> MemberType.Column Then Continue For
            ' This filter matches the one in ExportSectionsFromMembers, so every section name used
            ' here has been defined.
            If mem.B < 1 OrElse mem.H < 1 Then Continue For

            ' Members whose story Id is not a known key are skipped rather than failing the lookup
            ' below.
            If Not storyElevations.ContainsKey(mem.StoryId) Then Continue For

            ' Determine X, Y using absolute pos or grid
            Dim colX As Double
            Dim colY As Double
            If mem.UseAbsolutePos Then
                colX = mem.PosX1
                colY = mem.PosY1
            Else
                ' For a grid-placed column, AxisIdStart is searched among X axes and AxisIdEnd
                ' among Y axes, so the two fields hold the crossing pair.
                Dim colAxisX = grid.AxesX.FirstOrDefault(Function(item) item.Id = mem.AxisIdStart)
                Dim colAxisY = grid.AxesY.FirstOrDefault(Function(item) item.Id = mem.AxisIdEnd)
                If colAxisX Is Nothing OrElse colAxisY Is Nothing Then Continue For
                colX = colAxisX.Coordinate
                colY = colAxisY.Coordinate
            End If

            ' Z coordinates from story elevations
            Dim storyElev As Double = storyElevations(mem.StoryId)
            ' The column runs from its story's base up one story height, so it meets the beams
            ' placed at the base of the story above.
            Dim storyTopElev As Double = storyElev + storyHeights(mem.StoryId)

            ' Section name: C{B}x{H}
            Dim secName As String = "C" & CStr(mem.B) & "x" & CStr(mem.H)

            ' Add vertical frame
            Dim frameName As String = ""
            mySapModel.FrameObj.AddByCoord(colX, colY, storyElev,
                                            colX, colY, storyTopElev,
                                            frameName, secName, "", "Global")
            colCount += 1
        Next

        ' --- 6. Export Beams (horizontal frames) ---
        Dim beamCount As Integer = 0
        ' These are declared outside the loop, but each pass overwrites them, either directly or
        ' through GetBeamXYEtabs, which zeroes them first.
        Dim bmX1, bmY1, bmX2, bmY2 As Double
        For Each mem In members.Members
            If Not mem.IsActive OrElse mem.Type <> MemberType.Beam Then Continue For
            If mem.B < 1 OrElse mem.H < 1 Then Continue For

            If Not storyElevations.ContainsKey(mem.StoryId) Then Continue For

            ' Get begin/end X,Y
            If mem.UseAbsolutePos Then
                bmX1 = mem.PosX1
                bmY1 = mem.PosY1
                bmX2 = mem.PosX2
                bmY2 = mem.PosY2
            Else
                ' Grid-placed beams are resolved from a perpendicular axis plus start and end
                ' axes; unresolvable beams are skipped.
                If Not GetBeamXYEtabs(mem, grid, bmX1, bmY1, bmX2, bmY2) Then Continue For
            End If

            ' Both ends use the story base elevation, so every beam is horizontal.
            Dim bmElev As Double = storyElevations(mem.StoryId)

            ' Section name: D{B}x{H}
            Dim secName As String = "D" & CStr(mem.B) & "x" & CStr(mem.H)

            ' Add horizontal frame
            Dim frameName As String = ""
            mySapModel.FrameObj.AddByCoord(bmX1, bmY1, bmElev,
                                            bmX2, bmY2, bmElev,
                                            frameName, secName, "", "Global")
            beamCount += 1
        Next

        ' --- 7. Export Slabs ---
        Dim slabCount As Integer = 0
        For Each cel In slabs.Cells
            ' Same thickness filter as the section collection, so "S{thickness}" always exists.
            If Not cel.IsActive OrElse cel.Thickness < 1 Then Continue For

            If Not storyElevations.ContainsKey(cel.StoryId) Then Continue For

            Dim slabZ As Double = storyElevations(cel.StoryId)

            ' Section name: S{thickness}
            Dim secName As String = "S" & CStr(cel.Thickness)
            Dim areaName As String = ""

            ' Get polygon vertices (mm)
            Dim px(), py() As Double
            ' A stored polygon wins when it has at least three vertices; the vertex count comes
            ' from PolyX, so PolyY is expected to have as many entries.
            If cel.PolyX.Count >= 3 Then
                px = cel.PolyX.ToArray()
                py = cel.PolyY.ToArray()
            Else
                ' Find axes via IDs
                Dim x1Axis = grid.AxesX.FirstOrDefault(Function(item) item.Id = cel.AxisX1Id)
                Dim y1Axis = grid.AxesY.FirstOrDefault(Function(item) item.Id = cel.AxisY1Id)
                If x1Axis Is Nothing OrElse y1Axis Is Nothing Then Continue For

                ' The bay spans from the chosen axis to the next one in list order, not the next
                ' by coordinate.
                Dim idx1 As Integer = grid.AxesX.IndexOf(x1Axis)
                Dim idy1 As Integer = grid.AxesY.IndexOf(y1Axis)
                ' A slab anchored on the last X or Y axis has no next axis, so it is skipped.
                If idx1 + 1 >= grid.AxesX.Count OrElse idy1 + 1 >= grid.AxesY.Count Then Continue For

                Dim x2Axis = grid.AxesX(idx1 + 1)
                Dim y2Axis = grid.AxesY(idy1 + 1)

                ' With X axes at 0 and 6000 and Y axes at 0 and 4000, the corners are (0,0),
                ' (6000,0), (6000,4000), (0,4000), in that order.
                px = New Double() {x1Axis.Coordinate, x2Axis.Coordinate, x2Axis.Coordinate, x1Axis.Coordinate}
                py = New Double() {y1Axis.Coordinate, y1Axis.Coordinate, y2Axis.Coordinate, y2Axis.Coordinate}
            End If

            ' Z array: story elevation (mm) for every vertex
            Dim nPts As Integer = px.Length
            ' A VB array bound is the upper index, so this gives nPts elements.
            Dim z(nPts - 1) As Double
            For i = 0 To nPts - 1
                z(i) = slabZ
            Next

            ' Every vertex shares one Z, so each slab is a flat area at its story's base.
            mySapModel.AreaObj.AddByCoord(nPts, px, py, z, areaName, secName, "", "Global")
            slabCount += 1
        Next

        ' --- 8. Refresh ETABS view ---
        mySapModel.View.RefreshView(0, False)

        MessageBox.Show("Xuất ETABS thành công!" & vbCrLf &
                        String.Format("  Tầng: {0}", storyItems.Count) & vbCrLf &
                        String.Format("  Cột:  {0}", colCount) & vbCrLf &
                        String.Format("  Dầm:  {0}", beamCount) & vbCrLf &
                        String.Format("  Sàn:  {0}", slabCount),
                        "Xuất ETABS", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
    ''' <summary>
    ''' Rewrites the grid-lines database table: it reads the table to get its version and field
    ''' keys, builds flat rows of 11 strings each, then sets and applies the edit.
    ''' </summary>
    Private Sub ExportGridsToEtabs(ByVal mySapModel As cSapModel, ByVal grid As GridSystem)
        Dim TableKey As String = "Grid Definitions - Grid Lines"

        ' 1. Get Table Structure for editing
        Dim FieldKeyList As String = ""
        Dim TableVersion As Integer
        Dim FieldsKeysIncluded() As String = Nothing
        Dim NumberRecords As Integer
        Dim TableData() As String = Nothing
        Dim IsEmpty As Boolean
        Dim NumberFatalErrors As Integer
        Dim NumberErrors As Integer
        Dim NumberWarnings As Integer
        Dim NumberInfoMsgs As Integer
        Dim Summary As String
        ' The returned TableData is replaced below; only TableVersion and FieldsKeysIncluded are
        ' reused, so only the rows built here are sent.
        mySapModel.DatabaseTables.GetTableForEditingArray(TableKey, FieldKeyList, TableVersion, FieldsKeysIncluded, NumberRecords, TableData)

        ' 2. Prepare Table Data
        Dim ListData As New List(Of String)

        ' Free grid lines, when present, take priority and the axis lists are not sent at all.
        If grid.GridLines.Count > 0 Then
            ' Mode: GridLines
            For i As Integer = 0 To grid.GridLines.Count - 1
                Dim line = grid.GridLines(i)
                ' Lines are named G1, G2, ... by position; "0.##" keeps up to two decimals, e.g.
                ' 1234.567 becomes "1234.57".
                ListData.AddRange(New String() {"G1", "General (Cartesian)", "G" & (i + 1).ToString(), "", "", line.X1.ToString("0.##"), line.Y1.ToString("0.##"), line.X2.ToString("0.##"), line.Y2.ToString("0.##"), "Start", "Yes"})
            Next
            ' TableData must hold NumberRecords × 11 strings, one row per record.
            NumberRecords = grid.GridLines.Count
        Else
            ' Mode: AxesX / AxesY
            ' Coordinates are exported as absolute values, matching frames and slabs.
            ' Cartesian: Export X and Y direction axes
            ' X direction
            For i As Integer = 0 To grid.AxesX.Count - 1
                Dim xVal As String = grid.AxesX(i).Coordinate.ToString("0.##")
                ' X axes put their bubble at "End" and Y axes at "Start".
                ListData.AddRange(New String() {"G1", "X (Cartesian)", grid.AxesX(i).Name, xVal, "", "", "", "", "", "End", "Yes"})
            Next

            ' Y direction
            For i As Integer = 0 To grid.AxesY.Count - 1
                Dim yVal As String = grid.AxesY(i).Coordinate.ToString("0.##")
                ListData.AddRange(New String() {"G1", "Y (Cartesian)", grid.AxesY(i).Name, yVal, "", "", "", "", "", "Start", "Yes"})
            Next
            NumberRecords = grid.AxesX.Count + grid.AxesY.Count
        End If

        ' Convert List to Array
        TableData = ListData.ToArray()

        ' 3. Set Table & Apply
        mySapModel.DatabaseTables.SetTableForEditingArray(TableKey, TableVersion, FieldsKeysIncluded, NumberRecords, TableData)

        IsEmpty = False
        Summary = ""
        mySapModel.DatabaseTables.ApplyEditedTables(IsEmpty, NumberFatalErrors, NumberErrors, NumberWarnings, NumberInfoMsgs, Summary)
    End Sub
    ''' <summary>
    ''' Auto-detect all needed sections from members and slabs,
    ''' then create them in ETABS.
    ''' </summary>
    Private Sub ExportSectionsFromMembers(ByVal mySapModel As cSapModel,
                                           ByVal members As MemberCollection,
                                           ByVal slabs As SlabCellCollection)
        ' The set deduplicates names, so each size is defined once however many members share it.
        Dim secSet As New HashSet(Of String)

        ' Collect frame sections
        For Each mem In members.Members
            If Not mem.IsActive OrElse mem.B < 1 Then Continue For
            If mem.H < 1 Then Continue For

            ' Any member that is not a column gets the beam prefix "D".
            Dim secType As String = If(mem.Type = MemberType.Column, "C", "D")
            Dim secName As String = secType & CStr(mem.B) & "x" & CStr(mem.H)
            secSet.Add(secName)
        Next

        ' Collect area sections
        For Each cell In slabs.Cells
            If Not cell.IsActive OrElse cell.Thickness < 1 Then Continue For
            Dim secName As String = "S" & CStr(cell.Thickness)
            secSet.Add(secName)
        Next

        ' Define each section
        For Each secName In secSet
            Dim prefix As String = secName(0).ToString()
            If prefix = "C" OrElse prefix = "D" Then
                ' The size is parsed back from the name: "C30x50" gives parts "30" and "50".
                Dim parts = secName.Remove(0, 1).Split("x"c)
                If parts.Length = 2 Then
                    Dim hCm As Double = CDbl(parts(1))
                    Dim bCm As Double = CDbl(parts(0))
                    ' Depth gets H and width gets B, both from the name, with material "B25"
                    ' defined earlier; -1 requests the default color.
                    mySapModel.PropFrame.SetRectangle(secName, "B25", hCm, bCm, -1, "", "")
                End If
            ElseIf prefix = "S" Then
                ' "S200" gives a thickness of 200.
                Dim th As Double = CDbl(secName.Remove(0, 1))
                ' Slabs become thin-shell slab sections of material "B25".
                mySapModel.PropArea.SetSlab(secName, eSlabType.Slab, eShellType.ShellThin, "B25", th, -1, "", "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compute start/end coordinates of a beam member on the grid.
    ''' Returns False if coordinates cannot be determined (missing axes).
    ''' </summary>
    Private Function GetBeamXYEtabs(ByVal mem As Member, ByVal grid As GridSystem,
                                      ByRef x1 As Double, ByRef y1 As Double,
                                      ByRef x2 As Double, ByRef y2 As Double) As Boolean
        ' Zeroing first means a False return leaves all outputs at zero.
        x1 = 0 : y1 = 0 : x2 = 0 : y2 = 0

        ' With AxisIdPerp on Y direction and AxisIdStart/AxisIdEnd on X direction => horizontal line
        Dim isYPerp As Boolean = grid.AxesY.Any(Function(item) item.Id = mem.AxisIdPerp)
        Dim isXPerp As Boolean = grid.AxesX.Any(Function(item) item.Id = mem.AxisIdPerp)
        ' Perpendicular axis on Y: the beam runs along X, e.g. perpendicular Y = 4000 with start
        ' and end X = 0 and 6000 gives (0,4000) to (6000,4000).
        If isYPerp Then
            Dim perpAxis = grid.AxesY.FirstOrDefault(Function(item) item.Id = mem.AxisIdPerp)
            Dim startAxis = grid.AxesX.FirstOrDefault(Function(item) item.Id = mem.AxisIdStart)
            Dim endAxis = grid.AxesX.FirstOrDefault(Function(item) item.Id = mem.AxisIdEnd)
            If perpAxis Is Nothing OrElse startAxis Is Nothing OrElse endAxis Is Nothing Then Return False
            x1 = startAxis.Coordinate
            y1 = perpAxis.Coordinate
            x2 = endAxis.Coordinate
            y2 = perpAxis.Coordinate
        ElseIf isXPerp Then
            Dim perpAxis = grid.AxesX.FirstOrDefault(Function(item) item.Id = mem.AxisIdPerp)
            Dim startAxis = grid.AxesY.FirstOrDefault(Function(item) item.Id = mem.AxisIdStart)
            Dim endAxis = grid.AxesY.FirstOrDefault(Function(item) item.Id = mem.AxisIdEnd)
            If perpAxis Is Nothing OrElse startAxis Is Nothing OrElse endAxis Is Nothing Then Return False
            x1 = perpAxis.Coordinate
            y1 = startAxis.Coordinate
            x2 = perpAxis.Coordinate
            y2 = endAxis.Coordinate
        Else
            ' A perpendicular Id matching no axis leaves the beam unplaced.
            Return False
        End If

        Return True
    End Function
End Module
End Namespace
