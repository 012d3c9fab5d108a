' Turns a FloorSumary into a quantity take-off table and inserts it into the drawing with linked
' XData. ExportTable walks the summary's Walls, FColumns, Doors, Ceilings, FBeams, LanhTos,
' Floors, Sans, FHoles, Layers and OutSides in that order. For each one it appends a group header
' row to resultLists, then one row per element. For every row it also appends one entry to geo
' holding a segment type and the ObjectIds behind that row, so the two lists stay index-aligned.
' Wall rows merge all walls sharing a name prefix and set IsCount on them, which changes the
' summary passed in. WhatType separately maps a segment type to a label.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices
Imports System.Linq
Imports Autodesk.AutoCAD.Windows.ToolPalette

Namespace Mat_Bang_Dam
Module ExportKLTuong

    ''' <summary>
    ''' Every group except walls is emitted only when its collection is non-empty; walls always get
    ''' their header row. Dimension cells are written in mm, with some inputs multiplied by 1000
    ''' first. The last cell is an area rounded by format2.
    ''' </summary>
    Public Sub ExportTable(fls As FloorSumary)
        Dim angle As Integer = 80

        ' format1 rounds to a whole number and format2 keeps at most two decimals. For example,
        ' 37.456 gives "37" and "37.46", and 12.0 gives "12" under both.
        Dim format1 As String = "0"
        Dim format2 As String = "0.##"

        ' This header line is passed separately to the table insert and is not part of
        ' resultLists. Data rows therefore carry these seven tab-separated fields, while group
        ' header rows carry only two.
        Dim result As String = $"STT{vbTab}Tên cấu kiện{vbTab}Số lượng{vbTab}L (mm){vbTab}B (mm){vbTab}H (mm){vbTab}S (m2)"
        Dim number = 0
        ' The wall group header is added unconditionally and is paired below with an Other entry
        ' holding an empty list, which later yields no XData buffer.
        Dim resultLists As List(Of List(Of String)) = New List(Of List(Of String)) From {
            New List(Of String) From {DrawGrids2.ToABC(number, True), "Tường"}
        }
        ' geo receives exactly one entry for each row added to resultLists, in the same order, so
        ' the buffers built from it at the end line up with the rows of table1.
        Dim geo As List(Of KeyValuePair(Of ItemSegmentType, List(Of ObjectId))) = New List(Of KeyValuePair(Of ItemSegmentType, List(Of ObjectId))) From {
            New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Other, New List(Of ObjectId))
        }
        ' number indexes the group labels produced by DrawGrids2.ToABC. abc is the running row
        ' number within the current group and is reset to 1 at every new group.
        number += 1
        Dim abc As Integer = 1

        ' Walls are sorted by the value GetIncrement/ToInt gives for the part of the name before
        ' the first ".", then by name length. They are grouped by that prefix, so "T1.1" and
        ' "T1.2" both fall under "T1".
        For Each ist As ItemSegment In fls.Walls.OrderBy(Function(x) x.Name.Split(".")(0).GetIncrement.ToInt(0)).ThenBy(Function(x) x.Name.Length)
            With ist
                ' IsCount is set on every wall of a prefix once its row is written below. Later
                ' walls with the same prefix are skipped here, so each prefix gives at most one
                ' row.
                If .IsCount OrElse .Items.Count = 0 Then
                    Continue For
                End If
                Dim lyg As Double
                ' temp holds every wall in the summary whose name has the same prefix, this one
                ' included.
                Dim temp = fls.Walls.Where(Function(x) x.Name.Split(".")(0) = ist.Name.Split(".")(0)).ToList
                ' Thickness and height for the row come from the first Wall-type item of this wall
                ' only. When it has none, the wall is skipped without being marked counted, so
                ' another wall with the same prefix may still produce the row later.
                Dim tempLyg = .Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).ToList
                If tempLyg.Count = 0 Then
                    Continue For
                End If
                ' L is the sum of Rectangle.Dai over the Wall-type items of all same-prefix walls.
                ' For example, items of 4.2 and 3.8 give 8.0, written as "8000" in the L column.
                lyg = temp.Sum(Function(m) m.Items.Where(Function(i) i.ItemSegmentType = ItemSegmentType.Wall).Sum(Function(i) i.Rectangle.Dai))
                ' Two walls count as touching when any endpoint of one lies closer than this
                ' distance, in drawing units, to any endpoint of the other.
                Dim deltas = 50
                Dim count As Integer = 0
                ' Counts connected clusters of the same-prefix walls with a breadth-first search,
                ' and the cluster count becomes the quantity cell. Each wall not yet visited
                ' starts a new cluster, so walls A and B touching with C standing apart give 2.
                Dim visited As HashSet(Of ItemSegment) = New HashSet(Of ItemSegment)
                For Each wx As ItemSegment In temp
                    If visited.Contains(wx) Then Continue For
                    count += 1
                    Dim queue As Queue(Of ItemSegment) = New Queue(Of ItemSegment)
                    queue.Enqueue(wx)
                    ' Walls are marked visited when queued rather than when dequeued, so no wall
                    ' enters the queue twice.
                    visited.Add(wx)
                    While queue.Count > 0
                        Dim currentWall As ItemSegment = queue.Dequeue()
                        For Each otherWall In temp
                            If visited.Contains(otherWall) Then Continue For
                            ' Links are made by endpoint distance only: P01 and P02 of both walls
                            ' are compared pairwise, four checks in all.
                            If currentWall.P01.Dist2d(otherWall.P01) < deltas OrElse
                            currentWall.P01.Dist2d(otherWall.P02) < deltas OrElse
                            currentWall.P02.Dist2d(otherWall.P01) < deltas OrElse
                            currentWall.P02.Dist2d(otherWall.P02) < deltas Then
                                queue.Enqueue(otherWall)
                                visited.Add(otherWall)
                            End If
                        Next
                    End While
                Next
                Dim soLuong As Integer = count
                ' L is the summed length ×1000, B is the first Wall item's T ×1000, and H is its
                ' height ×1000. S is the summed length × that height, so L 8.0 and H 3.0 give
                ' "8000", "3000" and "24".
                resultLists.Add(New List(Of String) From {abc.ToString, .Name.Split(".")(0),
              soLuong.ToString, (lyg * 1000).ToString(format1),
              (1000 * tempLyg(0).T).ToString(format1),
              (tempLyg(0).H * 1000).ToString(format1),
              (lyg * tempLyg(0).H).ToString(format2)})
                ' The XData ids start with this wall's Wall-type item ids. Then each same-prefix
                ' wall's ObjectIdCollection is added, skipping null ids and ids already present.
                Dim wallObs = .Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).Select(Function(x) x.ObjectId).ToList
                Dim temp2 = New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Wall, wallObs)
                For Each wall In temp
                    For Each obs As ObjectId In wall.ObjectIdCollection
                        If obs <> ObjectId.Null AndAlso Not temp2.Value.Contains(obs) Then
                            temp2.Value.Add(obs)
                        End If
                    Next
                Next
                ' temp2's list is stored in geo before the next loop adds more ids to it. List is
                ' a reference type, so those later additions still appear in the entry held by
                ' geo.
                geo.Add(temp2)
                ' Marks every same-prefix wall as counted and adds the ids of their Wall-type
                ' items as well.
                For Each wall In temp
                    wall.IsCount = True
                    For Each obs As ItemSegment In wall.Items
                        If obs.ItemSegmentType = ItemSegmentType.Wall AndAlso obs.ObjectId <> ObjectId.Null AndAlso Not temp2.Value.Contains(obs.ObjectId) Then
                            temp2.Value.Add(obs.ObjectId)
                        End If
                    Next
                Next
                abc += 1
            End With
        Next

        If fls.FColumns.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Cột"})
            ' Group header rows get a default pair whose Value is Nothing, so they produce no
            ' XData buffer at the end.
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.FColumns
                Dim dai As Double
                Dim rong As Double
                Dim area As Double
                If obj.Rectangle.HasValue Then
                    dai = obj.ColumnInfor.B
                    rong = obj.ColumnInfor.H
                    ' For a column with a Rectangle, S is 2 × Count × (B + H) × Thickness, and
                    ' Thickness is shown in the L cell. For example, B 300, H 400, Thickness 3000
                    ' and Count 2 give 8,400,000, shown as "8.4" after dividing by 1,000,000.
                    area = 2 * obj.Count * (dai + rong) * obj.Thickness
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, obj.Thickness.ToString(format1),
                  dai.ToString(format1),
                  rong.ToString(format1),
                  (area / 1000000).ToString(format2)}
                           )
                Else
                    ' Non-rectangular entries use Region.Area when Region passes IsNN, otherwise
                    ' obj.Area, and leave the dimension cells blank. The later FloorInfor groups
                    ' use the same fallback.
                    area = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Ceiling, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.Doors.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Cửa"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As ItemSegment In fls.Doors
                ' S for a door is Count × B × H scaled by 0.000001. For example, 2 doors 900 wide
                ' and 2100 high give 3,780,000, shown as "3.78".
                Dim dai As Double = obj.Count.ToString * obj.B.ToString * obj.H.ToString
                resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
              obj.Count.ToString, obj.B.ToString(format1),
              "",
              obj.H.ToString(format1),
              (dai * 0.000001).ToString(format2)}
                       )
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Door, obj.ObjectIdCollection.ToList))
                abc += 1
            Next

        End If

        If fls.Ceilings.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Trần"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.Ceilings
                If obj.Rectangle.HasValue Then
                    ' Rectangular ceilings write Dai and Rong ×1000 in the B and H cells. S is
                    ' Count × Dai × Rong with no scaling, so 2 × 4 × 3 gives "24".
                    Dim dai As Double = obj.Count.ToString * obj.Rectangle.Dai.ToString * obj.Rectangle.Rong.ToString
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString,
                  "",
                  (obj.Rectangle.Dai * 1000).ToString(format1),
                  (obj.Rectangle.Rong * 1000).ToString(format1),
                  (dai * 1).ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Ceiling, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.FBeams.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Dầm"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.FBeams
                If obj.Rectangle.HasValue Then
                    Dim dai As Double = obj.Rectangle.Dai
                    Dim rong As Double = obj.Rectangle.Rong
                    ' cao is Thickness/1000, and t is the ItemSegment's T/1000, or 0 when there is
                    ' no ItemSegment.
                    Dim cao As Double = obj.Thickness / 1000.0
                    Dim t As Double = If(obj.ItemSegment IsNot Nothing, obj.ItemSegment.T / 1000.0, 0)
                    ' With HasWall only the two sides of height (cao − t) count; otherwise the
                    ' width Rong is added for the underside. For example, Count 1, Dai 5, Rong
                    ' 0.2, Thickness 500 and T 100 give 5 × (0.2 + 0.8) = 5 without a wall and 5 ×
                    ' 0.8 = 4 with one.
                    Dim area As Double = If(obj.HasWall, obj.Count * dai * (2 * (cao - t)), obj.Count * dai * (rong + (2 * (cao - t))))
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, (dai * 1000).ToString(format1),
                  (rong * 1000).ToString(format1),
                  obj.Thickness.ToString(format1),
                  (area).ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Ceiling, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.LanhTos.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Lanh Tô"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.LanhTos
                If obj.Rectangle.HasValue Then
                    Dim dai As Double = obj.Rectangle.Dai
                    Dim rong As Double = obj.Rectangle.Rong
                    Dim cao As Double = obj.Thickness / 1000.0
                    Dim t As Double = If(obj.ItemSegment IsNot Nothing, obj.ItemSegment.T / 1000.0, 0)
                    ' LanhTos use the same side-and-underside formula as FBeams, with Thickness
                    ' written to the H cell.
                    Dim area As Double = If(obj.HasWall, obj.Count * dai * (2 * (cao - t)), obj.Count * dai * (rong + (2 * (cao - t))))
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, (obj.Rectangle.Dai * 1000).ToString(format1),
                  (obj.Rectangle.Rong * 1000).ToString(format1),
                  obj.Thickness.ToString(format1),
                  (area).ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Ceiling, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.Floors.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Lát sàn"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.Floors
                ' Floors pick the rectangular layout by isRectangle rather than
                ' Rectangle.HasValue, then fill cells like ceilings, with S = Count × Dai × Rong.
                If obj.isRectangle Then
                    Dim dai As Double = obj.Count.ToString * obj.Rectangle.Dai.ToString * obj.Rectangle.Rong.ToString
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString,
                  "",
                  (obj.Rectangle.Dai * 1000).ToString(format1),
                  (obj.Rectangle.Rong * 1000).ToString(format1),
                  (dai * 1).ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Floor, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.Sans.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Bê tông sàn"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.Sans
                If obj.Rectangle.HasValue Then
                    ' Rectangular slabs prefer Region.Area scaled by 0.000001 when Region passes
                    ' IsNN, falling back to Count × Dai × Rong. Both branches read
                    ' obj.ItemSegment.T for the H cell, so every slab needs an ItemSegment.
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area * 0.000001, obj.Count * obj.Rectangle.Dai * obj.Rectangle.Rong)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, (obj.Rectangle.Dai * 1000).ToString(format1),
                  (obj.Rectangle.Rong * 1000).ToString(format1),
                  obj.ItemSegment.T.ToString(format1),
                  area.ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  obj.ItemSegment.T.ToString(format1),
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Floor, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.FHoles.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Lỗ thủng"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As FloorInfor In fls.FHoles
                If obj.isRectangle Then
                    ' Holes fill the L and B cells and leave H blank, with S = Count × Dai × Rong.
                    Dim dai As Double = obj.Count.ToString * obj.Rectangle.Dai.ToString * obj.Rectangle.Rong.ToString
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, (obj.Rectangle.Dai * 1000).ToString(format1),
                  (obj.Rectangle.Rong * 1000).ToString(format1),
                  "",
                  (dai * 1).ToString(format2)}
                           )
                Else
                    Dim area As Double = If(obj.Region.IsNN, obj.Region.Area, obj.Area)
                    resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
                  obj.Count.ToString, "",
                  "",
                  "",
                  (area / 1000000).ToString(format2)}
                           )
                End If
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Hole, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        If fls.Layers.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Ốp"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As ItemSegment In fls.Layers
                ' Layers put Rong ×1000 in the L cell and Dai ×1000 in the H cell, leaving B
                ' blank, with S = Count × Dai × Rong.
                Dim dai As Double = obj.Count.ToString * obj.Rectangle.Dai.ToString * obj.Rectangle.Rong.ToString
                resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
              obj.Count.ToString, (obj.Rectangle.Rong * 1000).ToString(format1),
              "",
              (obj.Rectangle.Dai * 1000).ToString(format1),
              (dai * 1).ToString(format2)}
                       )
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Layer, obj.ObjectIdCollection.ToList))
                abc += 1
            Next

        End If

        If fls.OutSides.Count > 0 Then
            resultLists.Add(New List(Of String) From {DrawGrids2.ToABC(number, True), "Trát ngoài"})
            geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
            number += 1
            abc = 1
            For Each obj As ItemSegment In fls.OutSides
                ' OutSides follow the door layout: B and H as given, and S = Count × B × H ×
                ' 0.000001.
                Dim dai As Double = obj.Count.ToString * obj.B.ToString * obj.H.ToString
                resultLists.Add(New List(Of String) From {abc.ToString, obj.Name,
              obj.Count.ToString, (1 * obj.B).ToString(format1),
              "",
              (1 * obj.H).ToString(format1),
              (dai * 0.000001).ToString(format2)}
                       )
                geo.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Layer, obj.ObjectIdCollection.ToList))
                abc += 1
            Next
        End If

        ' AutoCAD only accepts XData under a registered application name, so the name is
        ' registered before any buffer is built.
        Xdatas.AddRegApp("vallaVan.MBT.Connect")
        Dim resultBuffers = geo.Select(Function(x)
                                           ' Yields one item per geo entry, keeping the row order
                                           ' of table1. The item is an XData buffer tagged with
                                           ' the segment type name and ids when the pair and its
                                           ' list pass IsNN and the list is non-empty, otherwise
                                           ' Nothing.
                                           Return If(x.IsNN AndAlso x.Value.IsNN AndAlso x.Value.Count > 0, Xdatas.InitXdata("vallaVan.MBT.Connect", x.Key.ToString, x.Value), Nothing)
                                       End Function).ToList

        ' Cells are joined by tabs and rows by line feeds, matching the tab-separated header line.
        Dim table1 As String = String.Join(vbLf, resultLists.Select(Function(x) String.Join(vbTab, x)))
        Dim stk As String = ""
        ' Hands the rows, the header, the title, the row-aligned buffers and the fixed arguments
        ' to JigTables.InsertTableGetPoint; stk starts empty.
        JigTables.InsertTableGetPoint(table1, result, "BẢNG THỐNG KÊ CẤU KIỆN", stk, "sxCAD.MBT", False, 3, resultBuffers)
    End Sub
    ''' <summary>
    ''' Maps a segment type to the label used for group titles: "Dầm" for Beam, "Cột" for Column,
    ''' "Cửa" for Door, "Cửa sổ" for Window, "Ốp" for Layer and "Tường" for Wall.
    ''' </summary>
    Public Function WhatType(ist As ItemSegmentType) As String
        Select Case ist
            Case ItemSegmentType.Beam
                Return "Dầm"
            Case ItemSegmentType.Column
                Return "Cột"
            Case ItemSegmentType.Door
                Return "Cửa"
            Case ItemSegmentType.Window
                Return "Cửa sổ"
            Case ItemSegmentType.Layer
                Return "Ốp"
            Case ItemSegmentType.Wall
                Return "Tường"
        End Select
        ' Every other value, such as Ceiling, Floor or Hole, falls through to an empty string.
        Return ""
    End Function
End Module
End Namespace
