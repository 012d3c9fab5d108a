' Reads an exported structural model from an Excel workbook or an Access database and turns it
' into per-floor summaries of grids, columns and beams. GetBeamDatas loads a fixed set of named
' tables as lists of string rows. GetBeamColumns then walks those rows in a set order: points,
' grid lines, floors, section sizes, frame assignments, and finally columns and beams placed on
' their floors. Each step looks up the points, floors and frame assignments built by earlier
' steps, so the loops must stay in this order. Lengths are scaled by 1000 as they are read, and
' walls are added to the same floor list at the end.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Data
Imports System.Data.OleDb
Namespace Mat_Bang_Dam
Module ReadExcelDatas
    ''' <summary>
    ''' Returns floors ordered from highest to lowest elevation. Rows with too few cells for a loop
    ''' are skipped silently, and so are rows whose point, floor or section cannot be found.
    ''' </summary>
    Public Function GetBeamColumns(path As String) As List(Of FloorSumary)
        Dim result As New List(Of FloorSumary)
        Dim datas = GetBeamDatas(path)

        '/sử dụng "Point Object Connectivity" tạo điểm
        Dim ePoints As New List(Of ePoint)
        ' Each point takes its name, story and bay from columns 0, 2 and 3, and its coordinates
        ' from columns 5 to 7 scaled by 1000, so a Z of 3.2 becomes 3200. Later loops find points
        ' by UniqueName.
        For Each item In datas("Point Object Connectivity")
            If item.Count >= 8 Then
                ePoints.Add(New ePoint With {
                            .UniqueName = item(0),
                            .Story = item(2),
                            .PointBay = item(3),
                            .X = ToDouble(item(5)) * 1000,
                            .Y = ToDouble(item(6)) * 1000,
                            .Z = ToDouble(item(7)) * 1000
                            })
            End If
        Next

        '/ 2/xx = Point Bays sử dụng "Grid Definitions - Grid Lines" đọc tên, vị trí trục
        Dim dicBeams As New Dictionary(Of String, List(Of BeamInfor))
        Dim ditranhRow = 0.0
        Dim ditranhColumn = 0.0
        ' Grid lines are grouped by the grid system name in column 0. A line whose axis in column
        ' 1 does not start with X runs horizontally at Y = column 3 × 1000, across the full X
        ' range of the points. An X line runs vertically across the full Y range. Min and Max need
        ' at least one point, so grid lines with an empty point table throw here.
        For Each item In datas("Grid Definitions - Grid Lines")
            If item.Count > 4 Then
                Dim key = item(0)
                If Not dicBeams.ContainsKey(key) Then
                    'thêm grid
                    ditranhRow = 0
                    ditranhColumn = 0
                    dicBeams.Add(key, New List(Of BeamInfor))
                End If

                'Add to lastKey
                Dim dics As List(Of BeamInfor) = dicBeams(key)
                If item(1).Left(1).ToUpper <> "X" Then
                    Dim beam As New BeamInfor
                    beam.Name = item(2)
                    beam.P01 = New Point3d(ePoints.Min(Function(x) x.X), ToDouble(item(3)) * 1000 + ditranhColumn, 0)
                    beam.P02 = New Point3d(ePoints.Max(Function(x) x.X), ToDouble(item(3)) * 1000 + ditranhColumn, 0)

                    dics.Add(beam)
                Else
                    Dim beam As New BeamInfor
                    beam.Name = item(2)
                    beam.P01 = New Point3d(ToDouble(item(3)) * 1000 + ditranhRow, ePoints.Min(Function(x) x.Y), 0)
                    beam.P02 = New Point3d(ToDouble(item(3)) * 1000 + ditranhRow, ePoints.Max(Function(x) x.Y), 0)

                    dics.Add(beam)
                End If

            End If
        Next

        '/ 1/xx sử dụng "Point Object Connectivity" tạo các tầng
        For Each p In ePoints
            ' Creates one floor per distinct story, with the elevation taken from the Z of the
            ' first point met for that story. Every floor gets the same grid list instance, taken
            ' from the first grid system enumerated, or an empty list when there are no grid
            ' lines.
            If Not result.Any(Function(x) x.Name = p.Story) Then
                result.Add(New FloorSumary With {
                           .Name = p.Story,
                           .Height = 0,
                           .Elevation = p.Z,
                           .Columns = New List(Of ColumnInfor),
                           .Beams = New List(Of BeamInfor),
                           .Grids = If(dicBeams.Any, dicBeams.FirstOrDefault.Value, New List(Of BeamInfor))
                           })
            End If
        Next

        'sort and fill Heigh
        If result.Count > 0 Then

            ' Heights are filled in ascending order as the gap to the next floor up, then the list
            ' is re-sorted descending. For example, elevations 0, 3000 and 6000 give heights 3000,
            ' 3000 and 0 and end ordered 6000, 3000, 0. The top floor keeps height 0.
            result = result.OrderBy(Function(x) x.Elevation).ToList
            For i = 0 To result.Count - 1 - 1
                result(i).Height = result(i + 1).Elevation - result(i).Elevation
            Next

            result = result.OrderBy(Function(x) -x.Elevation).ToList
        End If

        '/ 3/xx Từ Point Bays tao cột + dam               
        For Each item_1 In datas("Point Bays")
            If item_1.Count > 4 Then
            End If
        Next
        Dim columDicts As New List(Of ColumnInfor)
        ' Rectangular concrete sections take B from column 4 and H from column 3, both ×1000.
        ' Sections with B below 50 after scaling (for example 0.04 → 40) are left out, so frames
        ' using them are never placed.
        For Each item In datas("Frame Sec Def - Conc Rect")
            If item.Count > 5 Then
                Dim col As New ColumnInfor With {
                    .Name = item(0),
                    .B = ToDouble(item(4)) * 1000,
                    .H = ToDouble(item(3)) * 1000
                    }
                With col
                    If .B >= 50 Then
                        columDicts.Add(col)
                    End If
                End With

            End If
        Next

        Dim frames As New List(Of ColumnInfor)
        ' Each frame assignment whose section name in column 5 matches a kept section records its
        ' story, label and name, plus that section's B, H and name. Columns and beams below find
        ' their size here by story and label.
        For Each item In datas("Frame Assigns - Sect Prop")
            If item.Count >= 6 Then
                '/Add Frames
                Dim propExist As ColumnInfor = columDicts.FirstOrDefault(Function(x) x.Name = item(5))
                If propExist IsNot Nothing Then
                    frames.Add(New ColumnInfor With {
                            .Story = item(0),
                            .Label = item(1),
                            .Name = item(2),
                            .B = propExist.B,
                            .H = propExist.H,
                            .PropFrame = propExist.Name
                })
                End If


            End If
        Next
        Dim FramePoints As New List(Of ColumnInfor)
        For Each item In datas("Column Bays")
            If item.Count > 3 Then
                Dim p1 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(1))
                Dim p2 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(2))
                If p1 IsNot Nothing AndAlso p2 IsNot Nothing AndAlso p1.UniqueName = p2.UniqueName Then
                    FramePoints.Add(New ColumnInfor With {
                                    .Name = item(0),
                                    .Location = p1.Location
                                    })
                End If
            End If
        Next
        ' A column is placed only when three lookups succeed: its story in column 1 is a known
        ' floor, its point in column 3 exists, and a frame assignment matches both story and label
        ' (column 2). Its name is read from the tbTienTo text box on taocotwpf at this point.
        For Each item In datas("Column Object Connectivity")
            If item.Count > 6 Then

                '/ src/1/xx Tìm floor
                Dim floorExist = result.FirstOrDefault(Function(x) x.Name = item(1))
                Dim ePoint = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(3))
                Dim frameExist As ColumnInfor = frames.FirstOrDefault(Function(x) x.Story = item(1) AndAlso x.Label = item(2))
                If floorExist IsNot Nothing AndAlso ePoint IsNot Nothing AndAlso frameExist IsNot Nothing Then
                    Dim frame As New ColumnInfor With {
                        .Name = MyCommands.taocotwpf.tbTienTo.Text,
                        .Label = item(2),
                        .B = frameExist.B,
                        .H = frameExist.H,
                        .Left = 0.5 * frameExist.B,
                        .Bottom = 0.5 * frameExist.H,
                        .PropFrame = frameExist.PropFrame,
                        .Location = ePoint.Location
                                     }

                    floorExist.Columns.Add(frame)

                End If
            End If
        Next
        Dim dics_Beams As New List(Of BeamInfor)
        For Each item In datas("Beam Bays")
            If item.Count > 3 Then
                Dim p1 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(1))
                Dim p2 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(2))
                If p1 IsNot Nothing AndAlso p2 IsNot Nothing Then
                    Dim pnt01 = p1.Location
                    Dim pnt02 = p2.Location
                    dics_Beams.Add(New BeamInfor With {
                                   .Label = item(0),
                                   .P01 = pnt01.GetUpperLeft(pnt02),
                                   .P02 = pnt01.GetLowerRight(pnt02)
                                   })
                End If
            End If
        Next
        ' A beam is kept only when its floor (column 1) and both end points (columns 3 and 4)
        ' exist. The two endpoint Z values must also pass Eq with 1, and the first endpoint's Z
        ' must pass Eq against the floor elevation with 100. Its size comes from the frame
        ' assignment with the same story and label.
        For Each item In datas("Beam Object Connectivity")
            If item.Count > 6 Then
                Dim floorExist = result.FirstOrDefault(Function(x) x.Name = item(1))
                Dim p1 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(3))
                Dim p2 = ePoints.FirstOrDefault(Function(x) x.UniqueName = item(4))
                If floorExist IsNot Nothing AndAlso p1 IsNot Nothing AndAlso p2 IsNot Nothing AndAlso Eq(p1.Z, p2.Z, 1) AndAlso _
                    Eq(p1.Z, floorExist.Elevation, 100) Then
                    Dim col As ColumnInfor = frames.FirstOrDefault(Function(x) x.Story = floorExist.Name AndAlso x.Label = item(2))
                    If col IsNot Nothing Then
                        Dim beam As New BeamInfor With {
                                    .Name = MyCommands.taodamwpf.tbTienTo.Text,
                           .Label = item(2),
                           .P01 = p1.Location.GetUpperLeft(p2.Location),
                           .P02 = p1.Location.GetLowerRight(p2.Location),
                           .B = col.B,
                           .H = col.H,
                           .Dx = (0.5 * col.B).ToString("0.00"),
                           .PropFrame = col.PropFrame
                                }

                        floorExist.Beams.Add(beam)

                    End If
                End If

            End If
        Next
        ' Walls are read only after floors are sorted and columns and beams placed, and they
        ' receive the same tables, points and finished floor list.
        ReadWallasColumns.ReadWalls(datas, ePoints, result)


        ' Copies every loaded table to the clipboard: the table name on one line, then each row
        ' with cells joined by tabs, with tables separated by a blank line.
        System.Windows.Clipboard.SetText(String.Join(vbLf & vbLf, datas.Select(Function(x)
                                                                                    Return x.Key & vbLf & _
                                                                                        String.Join(vbLf, x.Value.Select(Function(x1) String.Join(vbTab, x1)))
                                                                                End Function)))

        Return result
    End Function
    ''' <summary>
    ''' Returns a dictionary in which every expected key is present, each holding rows of cell
    ''' strings. A key stays empty when the file lacks that table, so callers can index any of these
    ''' keys without a missing-key error.
    ''' </summary>
    Public Function GetBeamDatas(path As String) As Dictionary(Of String, List(Of List(Of String)))
        '/ cấu trúc các truờng cần lấy
        Dim dics As New Dictionary(Of String, List(Of List(Of String)))
        dics.Add("Beam Bays", New List(Of List(Of String)))
        dics.Add("Beam Object Connectivity", New List(Of List(Of String)))
        dics.Add("Column Bays", New List(Of List(Of String)))
        dics.Add("Column Object Connectivity", New List(Of List(Of String)))
        dics.Add("Point Object Connectivity", New List(Of List(Of String)))
        dics.Add("Point Bays", New List(Of List(Of String)))
        dics.Add("Frame Assigns - Sect Prop", New List(Of List(Of String)))
        dics.Add("Frame Sec Def - Conc Rect", New List(Of List(Of String)))
        dics.Add("Grid Definitions - General", New List(Of List(Of String)))
        dics.Add("Grid Definitions - Grid Lines", New List(Of List(Of String)))
        dics.Add("Wall Object Connectivity", New List(Of List(Of String)))
        dics.Add("Wall Property Def - Specified", New List(Of List(Of String)))
        dics.Add("Area Assigns - Sect Prop", New List(Of List(Of String)))

        'Get sheet
        Dim keys = dics.Keys
        Dim lst As New List(Of String)
        lst.Add("Frame Section Property Definitions - Concrete Rectangular")
        lst.Add("Frame Assignments - Section Properties")
        lst.Add("Area Assignments - Section Properties")
        lst.Add("Wall Property Definitions - Specified")
        ' The Access reader gets the key names plus four long table names. Later, rows are kept
        ' only for tables whose name exactly matches a key.
        Dim listTables As List(Of String) = keys.Union(lst).ToList
        Dim pro As New Autodesk.AutoCAD.Runtime.ProgressMeter
        Dim isxlsx = path.Any("xls")
        ' isxlsx chooses between the Excel reader, which reads the whole file, and the Access
        ' reader limited to listTables. It also decides how many leading rows are skipped below.
        Dim data = If(isxlsx, ReadXlsxFiles.ReadFrom(path), ReadFromAccess.ReadFrom(path, listTables))

        ' A file that yields four or fewer tables is not read at all, and every list comes back
        ' empty.
        If data IsNot Nothing AndAlso data.Tables.Count > 4 Then
            ' The meter counts one step per table, plus one.
            pro.SetLimit(data.Tables.Count + 1)
            pro.Start("Open file")
            For Each table As DataTable In data.Tables
                System.Threading.Thread.Sleep(10)
                pro.MeterProgress()

                'check key
                If Not dics.ContainsKey(table.TableName) Then
                    Continue For
                End If

                ' ContainsKey above already requires an exact name match, so this case-insensitive
                ' lookup finds that same entry. Tables sharing a name add their rows to one list.
                Dim item = dics.FirstOrDefault(Function(x) x.Key.ToUpper = table.TableName.ToUpper)

                Dim lastUsedRow As Integer = table.Rows.Count
                Dim lastUsedColumn As Integer = table.Columns.Count

                EDs.Princ("ReadFromFile: lastUsedRow=" & lastUsedRow & "/lastUsedColumn=" & lastUsedColumn)

                ' Excel data starts at row index 3, skipping the first three rows of each table;
                ' Access data starts at row 0.
                For index As Integer = If(isxlsx = True, 3, 0) To lastUsedRow - 1
                    Dim lst_1 As New List(Of String)
                    For j As Integer = 0 To lastUsedColumn - 1
                        ' Empty database cells arrive as DBNull, whose ToString gives an empty
                        ' string, so each row holds one string per column.
                        lst_1.Add((If(table.Rows(index)(j) Is Nothing, "", table.Rows(index)(j))).ToString())
                    Next
                    item.Value.Add(lst_1)
                Next
            Next

        End If
        ' Stop runs whether or not any table was read.
        pro.Stop()
        Return dics
    End Function


End Module
End Namespace
