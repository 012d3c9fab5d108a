' Reads a structural model export, either a spreadsheet or an Access database, and turns its
' tables into a list of floors carrying columns, beams and grid lines in millimetres. GetBeamDatas
' loads the recognised tables into a dictionary of text rows keyed by table name. GetBeamColumns
' then walks those rows in a fixed order. Points come first, because grids, floors, columns and
' beams look up coordinates by point name. Section definitions come before section assignments,
' and assignments before the column and beam connectivity that needs their sizes. Walls are added
' last through ReadWallasColumns, and the raw tables are copied to the clipboard as tab-separated
' text.
Imports System.Data.OleDb
Imports System.Threading
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.StringHelper
Imports vallavan.ReadXmlProjects
Imports vallavan.Beam
Imports vallavan.Mat_Bang_Dam
Imports vallavan.My_Winform_Code
Imports ExcelDataReader
Imports System.Windows.Interop


Namespace Mat_Bang_Dam
Module ReadExcelDatas
    ''' <summary>
    ''' Returns floors sorted from highest elevation to lowest. Every dics.Item lookup below relies
    ''' on GetBeamDatas pre-creating that key, so a table missing from the file gives an empty list
    ''' rather than a missing key.
    ''' </summary>
    Function GetBeamColumns(path As String) As List(Of FloorSumary)
        Dim datas As New List(Of FloorSumary)
        Dim dics As Dictionary(Of String, List(Of List(Of String))) = GetBeamDatas(path)
        Dim Points As New List(Of ePoint)
        ' Rows need at least eight cells because the coordinates sit in cells 5 to 7. Coordinates
        ' are scaled by 1000, so a value of 3.5 becomes 3500.
        For Each line As List(Of String) In dics.Item("Point Object Connectivity")
            If line.Count >= 8 Then
                Points.Add(New ePoint With {
                    .UniqueName = line(0),
                    .Story = line(2),
                    .PointBay = line(3),
                    .X = ToDouble(line(5), 0) * 1000,
                    .Y = ToDouble(line(6), 0) * 1000,
                    .Z = ToDouble(line(7), 0) * 1000
                })
            End If

        Next

        ' Grid lines are grouped by the grid system id in cell 0.
        Dim Grids As New Dictionary(Of String, List(Of BeamInfor))
        Dim MinX = 0.0, MinY = 0.0
        For Each line As List(Of String) In dics.Item("Grid Definitions - Grid Lines")
            If (line.Count > 4) Then
                Dim GridLineID = line.Item(0)
                ' MinX and MinY are reset at the start of each new grid system and added as
                ' offsets to every grid ordinate.
                If Not Grids.ContainsKey(GridLineID) Then
                    MinX = 0.0
                    MinY = 0.0
                    Grids.Add(GridLineID, New List(Of BeamInfor))
                End If
                Dim beam As BeamInfor
                ' A grid whose cell 1 does not start with X becomes a horizontal line at Y = cell
                ' 3 × 1000, spanning the smallest to largest point X. An X grid becomes a vertical
                ' line spanning the point Y range. Both cases call Min and Max on Points, so at
                ' least one point must have been read.
                If line(1).Left(1).ToUpper <> "X" Then
                    beam = New BeamInfor With {
                        .Name = line(2),
                        .P01 = New Point3d(Points.Min(Function(x) x.X), ToDouble(line(3), 0) * 1000 + MinY, 0),
                        .P02 = New Point3d(Points.Max(Function(x) x.X), ToDouble(line(3), 0) * 1000 + MinY, 0)
                        }
                Else
                    beam = New BeamInfor With {
                                 .Name = line(2),
                                 .P01 = New Point3d(ToDouble(line(3), 0) * 1000 + MinX, Points.Min(Function(x) x.Y), 0),
                                 .P02 = New Point3d(ToDouble(line(3), 0) * 1000 + MinX, Points.Max(Function(x) x.Y), 0)
                             }
                End If
                Grids(GridLineID).Add(beam)
            End If
        Next

        ' Creates one floor per distinct story name. Its elevation is the Z of the first point met
        ' for that story.
        For Each pt As ePoint In Points
            If Not datas.Any(Function(x) x.Name = pt.Story) Then
                datas.Add(New FloorSumary With {
                          .Name = pt.Story,
                          .Height = 0.0,
                          .Elevation = pt.Z,
                          .Columns = New List(Of ColumnInfor),
                          .Beams = New List(Of BeamInfor),
                          .Grids = If(Grids.Any, Grids.FirstOrDefault.Value, New List(Of BeamInfor))
                          })
            End If
        Next
        ' Heights are taken after sorting by elevation ascending: each floor's height is the gap
        ' to the next floor up. For elevations 0, 3500 and 7000 this gives heights 3500, 3500 and
        ' 0, so the top floor keeps 0. The list is then re-sorted from top to bottom.
        If datas.Count > 0 Then
            datas = datas.OrderBy(Function(x) x.Elevation).ToList
            For i As Integer = 0 To datas.Count - 1 - 1
                datas(i).Height = datas(i + 1).Elevation - datas(i).Elevation
            Next
            datas = datas.OrderBy(Function(x) -x.Elevation).ToList
        End If

        For Each line In dics.Item("Point Bays")
            If line.Count > 4 Then
            End If
        Next

        Dim Columns_Def As New List(Of ColumnInfor)
        ' Cell 4 is read as the width B and cell 3 as the depth H, both scaled to millimetres.
        For Each line In dics.Item("Frame Sec Def - Conc Rect")
            If line.Count > 5 Then
                Dim col As New ColumnInfor With {
                    .Name = line(0),
                    .B = ToDouble(line(4), 0) * 1000,
                    .H = ToDouble(line(3), 0) * 1000
                    }
                ' Sections narrower than 50 mm are dropped. For example, 0.04 becomes 40 and is
                ' skipped.
                If col.B < 50 Then Continue For
                Columns_Def.Add(col)
            End If
        Next
        Dim Columns_NoDef As New List(Of ColumnInfor)
        ' Joins each frame assignment (story, label, name) to its rectangular section through cell
        ' 5. Frames whose section is not in Columns_Def are left out, and both column and beam
        ' sizes are later taken from this list.
        For Each line In dics.Item("Frame Assigns - Sect Prop")
            If line.Count >= 6 Then
                Dim col = Columns_Def.FirstOrDefault(Function(x) x.Name = line(5))
                If col IsNot Nothing Then
                    Columns_NoDef.Add(New ColumnInfor With {
                         .Story = line(0),
                         .Label = line(1),
                         .Name = line(2),
                         .B = col.B,
                         .H = col.H,
                         .PropFrame = col.Name
                         })
                End If
            End If
        Next
        Dim Columns_Coord As New List(Of ColumnInfor)
        For Each line In dics.Item("Column Bays")
            If line.Count > 3 Then
                Dim pt1 = Points.FirstOrDefault(Function(x) x.UniqueName = line(1))
                Dim pt2 = Points.FirstOrDefault(Function(x) x.UniqueName = line(2))
                If pt1 IsNot Nothing AndAlso pt2 IsNot Nothing Then
                    ' Only bays whose two point references resolve to the same point are kept.
                    If pt1.UniqueName = pt2.UniqueName Then
                        Columns_Coord.Add(New ColumnInfor With {
                            .Name = line(0),
                            .Location = pt1.Location
                            })
                    End If

                End If
            End If
        Next


        ' Cell 1 is the story, cell 2 the frame label and cell 3 the point name. A column is added
        ' only when all three lookups succeed.
        For Each line In dics.Item("Column Object Connectivity")
            If line.Count > 6 Then
                Dim Floor = datas.FirstOrDefault(Function(x) x.Name = line(1))
                Dim pt1 = Points.FirstOrDefault(Function(x) x.UniqueName = line(3))
                ' The section is matched by story and label together, because the same label can
                ' repeat on different stories.
                Dim cOL = Columns_NoDef.FirstOrDefault(Function(x) x.Story = line(1) AndAlso x.Label = line(2))
                If Floor IsNot Nothing AndAlso pt1 IsNot Nothing AndAlso cOL IsNot Nothing Then
                    ' The name prefix comes from the column form's text box. Left and Bottom are
                    ' half the section size, so a 300 × 500 column gives 150 and 250.
                    Dim colInfor As New ColumnInfor With {
                        .Name = MyCommands.taocotwpf.tbTienTo.Text,
                        .Label = line(2),
                        .B = cOL.B,
                        .H = cOL.H,
                        .Left = 0.5 * cOL.B,
                        .Bottom = 0.5 * cOL.H,
                        .PropFrame = cOL.PropFrame,
                        .Location = pt1.Location
                        }
                    Floor.Columns.Add(colInfor)
                End If
            End If
        Next

        Dim Beams_Coord As New List(Of BeamInfor)
        For Each line In dics.Item("Beam Bays")
            If line.Count > 3 Then
                Dim pt1 = Points.FirstOrDefault(Function(x) x.UniqueName = line(1))
                Dim pt2 = Points.FirstOrDefault(Function(x) x.UniqueName = line(2))
                If pt1 IsNot Nothing AndAlso pt2 IsNot Nothing Then
                    Beams_Coord.Add(New BeamInfor With {
                        .Label = line(0),
                        .P01 = GetUpperLeft(pt1.Location, pt2.Location),
                        .P02 = GetLowerRight(pt1.Location, pt2.Location)
                        })
                End If

            End If
        Next
        Dim Beams_NoCoord As New List(Of BeamInfor)
        ' Cells 3 and 4 name the two beam end points. The Maths.Eq conditions compare the two
        ' ends' Z with each other, with 1 as the last argument, and with the floor elevation, with
        ' 100 as the last argument. A beam failing any check is not added.
        For Each line In dics.Item("Beam Object Connectivity")
            If line.Count > 6 Then
                Dim Floor = datas.FirstOrDefault(Function(x) x.Name = line(1))
                Dim pt0 = Points.FirstOrDefault(Function(x) x.UniqueName = line(3))
                Dim pt9 = Points.FirstOrDefault(Function(x) x.UniqueName = line(4))
                If Floor IsNot Nothing AndAlso pt0 IsNot Nothing AndAlso pt9 IsNot Nothing AndAlso Maths.Eq(pt0.Z, pt9.Z, 1) AndAlso Maths.Eq(pt0.Z, Floor.Elevation, 100) Then
                    Dim col = Columns_NoDef.FirstOrDefault(Function(x) x.Story = Floor.Name AndAlso x.Label = line(2))
                    If col IsNot Nothing Then
                        ' Dx stores half the width as text with two decimals, so B = 220 gives
                        ' "110.00". The name prefix comes from the beam form's text box.
                        Dim bmInfor = New BeamInfor With {
                                                         .Name = MyCommands.taodamwpf.tbTienTo.Text,
                                                         .Label = line(2),
                                                         .P01 = GetUpperLeft(pt0.Location, pt9.Location),
                                                         .P02 = GetLowerRight(pt0.Location, pt9.Location),
                                                         .B = col.B,
                                                         .H = col.H,
                                                         .Dx = (0.5 * col.B).ToString("0.00"),
                                                         .PropFrame = col.PropFrame
                                                         }
                        Floor.Beams.Add(bmInfor)

                    End If
                End If
            End If
        Next

        ' Runs after floors, columns and beams exist, with the raw tables and points, so it can
        ' add to the floors built above.
        ReadWallasColumns.ReadWalls(dics, Points, datas)

        '=====Hien thi===============
        System.Windows.Clipboard.SetText(String.Join(vbLf & vbLf, dics.Select(Function(x) x.Key & vbLf & String.Join(vbLf, x.Value.Select(Function(x1) String.Join(vbTab, x1))))))
        ' Each table is written to the clipboard as its name, then one tab-separated line per row,
        ' with a blank line between tables.
        Return datas
    End Function

    ''' <summary>
    ''' Always returns the full set of keys, even when the file cannot be read. In that case every
    ''' list is simply empty.
    ''' </summary>
    Function GetBeamDatas(path As String) As Dictionary(Of String, List(Of List(Of String)))

        Dim Dics As New Dictionary(Of String, List(Of List(Of String))) From {
            {"Beam Bays", New List(Of List(Of String))},
            {"Beam Object Connectivity", New List(Of List(Of String))},
            {"Column Bays", New List(Of List(Of String))},
            {"Column Object Connectivity", New List(Of List(Of String))},
            {"Point Object Connectivity", New List(Of List(Of String))},
            {"Point Bays", New List(Of List(Of String))},
            {"Frame Assigns - Sect Prop", New List(Of List(Of String))},
            {"Frame Sec Def - Conc Rect", New List(Of List(Of String))},
            {"Grid Definitions - General", New List(Of List(Of String))},
            {"Grid Definitions - Grid Lines", New List(Of List(Of String))},
            {"Wall Object Connectivity", New List(Of List(Of String))},
            {"Wall Property Def - Specified", New List(Of List(Of String))},
            {"Area Assigns - Sect Prop", New List(Of List(Of String))}
        }
        ' The longer table names are added only to the list passed to the Access reader. Rows are
        ' copied only from tables whose name is already a key of Dics.
        Dim TbNames = Dics.Keys.Union(
            New List(Of String) From {
                "Frame Section Property Definitions - Concrete Rectangular",
                "Frame Assignments - Section Properties",
                "Area Assignments - Section Properties",
                "Wall Property Definitions - Specified"}).ToList
        Dim Prs = New ProgressMeter
        Dim isXlsxFile = path.Any("xls")
        Dim datas = If(isXlsxFile, ReadXlsxFiles.ReadFrom(path), ReadFromAccess.ReadFrom(path, TbNames))
        ' Tables are read only when the source yields more than four of them. The progress limit
        ' is the table count plus one.
        If datas IsNot Nothing AndAlso datas.Tables.Count > 4 Then
            Prs.SetLimit(datas.Tables.Count + 1)
            Prs.Start("Open file")
            For Each dt As DataTable In datas.Tables
                Thread.Sleep(10)
                Prs.MeterProgress()
                ' ContainsKey is case-sensitive, so a table name must match a key exactly before
                ' the case-insensitive lookup on the next line runs.
                If Not Dics.ContainsKey(dt.TableName) Then Continue For
                Dim line = Dics.FirstOrDefault(Function(x) x.Key.ToUpper = dt.TableName.ToUpper)
                Dim lastUsedRow As Integer = dt.Rows.Count
                Dim lastUsedColumn As Integer = dt.Columns.Count
                Princ("ReadFromFile: lastUsedRow=" & lastUsedRow & "/lastUsedColumn=" & lastUsedColumn, "")
                ' Spreadsheet tables start at row index 3, skipping the first three rows. Access
                ' tables start at row 0.
                For iRow = If(isXlsxFile, 3, 0) To lastUsedRow - 1
                    Dim datai As New List(Of String)
                    For iCol = 0 To lastUsedColumn - 1
                        ' Nothing cells become "", so every row holds one string per column of its
                        ' table.
                        datai.Add((If(dt.Rows(iRow)(iCol) Is Nothing, "", dt.Rows(iRow)(iCol))).ToString)
                    Next
                    line.Value.Add(datai)
                Next

            Next
        End If
        ' Stop is called whether or not any table was read.
        Prs.Stop()
        Return Dics
    End Function


End Module
End Namespace
