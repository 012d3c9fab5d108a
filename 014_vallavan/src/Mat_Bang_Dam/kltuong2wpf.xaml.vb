' Collects wall, column and door segments along one picked axis line and shows running totals for
' each kind in labels. The axis must be picked first, because it fills FLS.Line, P01 and P02, and
' every item handler refuses to run until FLS.Line is set. Items arrive in three ways: picking
' lines one by one, window-selecting lines and dimensions, or picking with drawing enabled. All
' three routes end in AddWall, AddColumn or AddDoor, which snap the segment onto the axis, append
' to the shared FLS.Items list and rebuild that kind's label, while the clear handlers remove one
' kind from the same list.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Mat_Bang_Dam
Class KLTuong2WPF
    ''' <summary>
    ''' FLS holds all shared state for the control: Line, P01 and P02 keep the axis, and Items keeps
    ''' every wall, column and door segment, told apart only by ItemSegmentType.
    ''' </summary>
    Friend FLS As New ItemSegment
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        FullValue()
    End Sub

    Private Sub lbFloorInfor_MouseLeftButtonUp(ByVal sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim item = TryCast(sender, Control)
        If item Is Nothing Then Exit Sub
        If item.ToolTip Is Nothing Then Exit Sub
        ' Clicking echoes the control's tooltip, which holds the full summary, to the editor;
        ' controls without a tooltip are skipped.
        Mat_bang_dam.EDs.WriteLine("" & vbLf & item.ToolTip, "")
    End Sub

    ''' <summary>
    ''' Background is set twice, so LightSlateGray is what remains; the function returns True on
    ''' every call.
    ''' </summary>
    Function FullValue() As Boolean
        [Static].Background = Brushes.Red
        [Static].Background = Brushes.LightSlateGray
        Return True
    End Function

    Private Sub bPickGrid_Click(sender As Object, e As RoutedEventArgs)
        Dim line = GetLine(Curs.Editor)
        If line Is Nothing Then Exit Sub
        ' Lines of 10 drawing units or less are ignored and the previous axis stays in place.
        If line.Length <= 10 Then Exit Sub
        FLS.Line = line
        FLS.P01 = line.StartPoint
        FLS.P02 = line.EndPoint

        ' Lengths are scaled by 0.001 for display, so a 6250 line shows as L=6.25; the tooltip
        ' repeats it with two fixed decimals, tbTenSan and the endpoints.
        lbGridInfor.Content = "L=" & Math.Round((line.Length * 0.001), 2).ToString
        lbGridInfor.ToolTip = "Trục: " & tbTenSan.Text & " Chiều dài: " & (0.001 * line.Length).ToString("0.00") & vbLf & "P01/P02=" & FLS.P01.ToXY(FLS.P02)
        Mat_bang_dam.EDs.WriteLine(lbGridInfor.ToolTip, "")
    End Sub

    Private Sub bPickWall_Click(sender As Object, e As RoutedEventArgs)
        PickWall_Click()
    End Sub
    ''' <summary>
    ''' GetLine supplies one line, which is drawn as a polyline on LA.Wall and then passed to
    ''' AddWall. The Exit Do at the end limits the loop body to one pass, so each click adds a
    ''' single wall, whereas the column and door pickers keep prompting.
    ''' </summary>
    Private Sub PickWall_Click(Optional ByVal toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        Dim ed = Curs.Editor
        Dim line = GetLine(ed)
        Do While (line IsNot Nothing)
            ' Index 256 sets the picked line's color to ByLayer.
            line.ColorIndex = 256
            ' The document lock spans the layer creation and the optional database write, which
            ' AutoCAD requires when the database is changed from outside a command.
            Using Mat_bang_dam.EDs.DOC.LockDocument()
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Wall", True, 4, "CONTINUOUS", False)
                Dim poly = FromVertexs({line.StartPoint, line.EndPoint})
                SetLayer(poly, "LA.Wall")
                ' Only the draw buttons pass toDatabase=True; otherwise the polyline is built but
                ' never added to the drawing.
                If toDatabase Then poly.ToDatabase(Nothing, Nothing, -1)
            End Using
            ' AddWall runs after the lock is released and works on the picked line, not on the
            ' polyline.
            AddWall(line)
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Both ends are moved onto the axis with GetClosestPointTo, so stored segments lie on
    ''' FLS.Line. Because Line is a reference type, the caller's line object ends up with the
    ''' snapped endpoints.
    ''' </summary>
    Private Sub AddWall(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)

        ' T is tbChieuDayTuong scaled by 0.001 when the entry is above 1, else 220 scaled the same
        ' way: an entry of 200 gives 0.2, and 0.5 or empty gives 0.22. H is used as entered when
        ' above 0.1, else 3.3, without scaling.
        FLS.Items.Add(New ItemSegment With {
              .P01 = ln.StartPoint,
              .P02 = ln.EndPoint,
              .Line = ln,
              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
              .H = If(ToDouble(tbChieuCao.Text, 0) > 0.1, ToDouble(tbChieuCao.Text, 0), 3.3),
              .ItemSegmentType = ItemSegmentType.Wall
          })
        ' The rectangle is anchored at the start point and measures Length by 1000·H. With Length
        ' 4500 and H 3.3, the curve runs to a point offset by 4500 and 3300, giving Dai 4.5 and
        ' Rong 3.3.
        FLS.Items.Last.Rectangle = New Rectangle With {
            .Curve = FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
            .Dai = ln.Length * 0.001,
            .Rong = FLS.Items.Last.H,
            .HasValue = True
        }

        ' The summary is rebuilt from every wall on each call. Walls are ordered by the distance
        ' of P01 from the axis start, so the tooltip lists them along the axis; walls of 3000 and
        ' 1500 show SL=2 L=4.50.
        Dim lts = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList()
        If lts.Any = True Then
            lbWallInfors.Content = "SL=" & lts.Count & " L=" & (0.001 * lts.Sum(Function(x) x.Line.Length)).ToString("0.00")
            lbWallInfors.ToolTip = String.Join(vbLf, lts.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") & " Dày=" & x.T))
        End If
    End Sub
    Private Sub bPickColumn_Click(sender As Object, e As RoutedEventArgs)
        PickColumn_Click()
    End Sub
    ''' <summary>
    ''' After each column the loop calls GetLine again, so picking continues until GetLine returns
    ''' Nothing.
    ''' </summary>
    Private Sub PickColumn_Click(Optional ByVal toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        Dim ed = Curs.Editor
        Dim line = GetLine(ed)
        Do While (line IsNot Nothing)
            line.ColorIndex = 256
            Using Mat_bang_dam.EDs.DOC.LockDocument()
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Column", True, 1, "CONTINUOUS", False)
                Dim poly = FromVertexs({line.StartPoint, line.EndPoint})
                SetLayer(poly, "LA.Column")
                If toDatabase Then poly.ToDatabase(Nothing, Nothing, -1)
            End Using
            AddColumn(line)
            line = GetLine(ed)
        Loop
    End Sub
    Private Sub AddColumn(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)

        ' T is filled from tbChieuDayTuong here too, with the same 0.001 scaling and 220 fallback
        ' used for walls.
        FLS.Items.Add(New ItemSegment With {
              .P01 = ln.StartPoint,
              .P02 = ln.EndPoint,
              .Line = ln,
              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
              .H = If(ToDouble(tbChieuCao.Text, 0) > 0.1, ToDouble(tbChieuCao.Text, 0), 3.3),
              .ItemSegmentType = ItemSegmentType.Column
          })
        ' Count is set only for a positive tbSoLuongTuong value; otherwise ItemSegment's own
        ' default remains.
        If Maths.CInt(tbSoLuongTuong.Text, 0) > 0 Then FLS.Items.Last.Count = Maths.CInt(tbSoLuongTuong.Text, 0)
        FLS.Items.Last.Rectangle = New Rectangle With {
            .Curve = FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
            .Dai = ln.Length * 0.001,
            .Rong = FLS.Items.Last.H,
            .HasValue = True
        }
        Dim lts = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Column).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList()
        If lts.Any = True Then
            lbColumnInfors.Content = "SL=" & lts.Count & " L=" & (0.001 * lts.Sum(Function(x) x.Line.Length)).ToString("0.00")
            ' The column tooltip lists H as Cao instead of the wall's T.
            lbColumnInfors.ToolTip = String.Join(vbLf, lts.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") & " Cao=" & x.H))
        End If
    End Sub

    Private Sub bPickDoor_Click(sender As Object, e As RoutedEventArgs)
        PickDoor_Click()
    End Sub
    ''' <summary>
    ''' Uses the same repeating pick loop as columns, on layer LA.Door.
    ''' </summary>
    Private Sub PickDoor_Click(Optional ByVal toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        Dim ed = Curs.Editor
        Dim line = GetLine(ed)
        Do While (line IsNot Nothing)
            line.ColorIndex = 256
            Using Mat_bang_dam.EDs.DOC.LockDocument()
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Door", True, 11, "CONTINUOUS", False)
                Dim poly = FromVertexs({line.StartPoint, line.EndPoint})
                SetLayer(poly, "LA.Door")
                If toDatabase Then poly.ToDatabase(Nothing, Nothing, -1)
            End Using
            AddDoor(line)
            line = GetLine(ed)
        Loop
    End Sub
    Private Sub AddDoor(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)

        ' Door H reads tbChieuCaoCua rather than tbChieuCao, with the same 0.1 threshold and 3.3
        ' fallback.
        FLS.Items.Add(New ItemSegment With {
              .P01 = ln.StartPoint,
              .P02 = ln.EndPoint,
              .Line = ln,
              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
              .H = If(ToDouble(tbChieuCaoCua.Text, 0) > 0.1, ToDouble(tbChieuCaoCua.Text, 0), 3.3),
              .ItemSegmentType = ItemSegmentType.Door
          })
        FLS.Items.Last.Rectangle = New Rectangle With {
            .Curve = FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
            .Dai = ln.Length * 0.001,
            .Rong = FLS.Items.Last.H,
            .HasValue = True
        }
        Dim lts = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList()
        If lts.Any = True Then
            lbDoorInfors.Content = "SL=" & lts.Count & " L=" & (0.001 * lts.Sum(Function(x) x.Line.Length)).ToString("0.00")
            lbDoorInfors.ToolTip = String.Join(vbLf, lts.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") & " Cao=" & x.H))
        End If
    End Sub
    Private Sub bClearWall_Click(sender As Object, e As RoutedEventArgs)
        ' Only a Yes answer clears; No and Cancel keep the walls. The prompt is skipped when there
        ' are no walls.
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Tường hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                ' RemoveAll removes only walls, so columns and doors in the same list are kept.
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                lbWallInfors.Content = "Infor"
                lbWallInfors.ToolTip = ""
            End If
        End If
    End Sub

    Private Sub bClearColumn_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Column).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Cột hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Column)
                lbColumnInfors.Content = "Infor"
                lbColumnInfors.ToolTip = ""
            End If
        End If
    End Sub

    Private Sub bClearDoor_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Cửa hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Door)
                lbDoorInfors.Content = "Infor"
                lbDoorInfors.ToolTip = ""
            End If
        End If
    End Sub

    Private Sub bPickWallThickness_Click(sender As Object, e As RoutedEventArgs)
        Dim line = GetLine(Curs.Editor)
        If line Is Nothing Then Exit Sub
        If line.Length <= 10 Then Exit Sub
        ' The picked length is stored rounded to two decimals and unscaled; AddWall later
        ' multiplies it by 0.001, so a pick of 200 gives T = 0.2.
        tbChieuDayTuong.Text = Math.Round(line.Length, 2).ToString
    End Sub

    Private Sub xpander_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' Toggles the collapsed state. While the content reads +, Height becomes NaN so WPF sizes
        ' the control to its content, and the sign flips to -. Otherwise Height is 0 and the sign
        ' returns to +.
        Me.Height = If(xpander.Content.ToString = "+", Double.NaN, 0)
        xpander.Content = If(xpander.Content.ToString = "+", "-", "+")
    End Sub

    Private Sub bSelectWall_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        ' Existing walls are cleared first through the confirmation prompt; if the user declines,
        ' the newly selected walls are appended to the old ones.
        bClearWall_Click(Nothing, Nothing)
        ' The filter accepts any entity type whose name ends in LINE or DIMENSION.
        Dim acObjIdColl = EDs.Select(ED, 0, "*LINE,*DIMENSION")
        If acObjIdColl.Count = 0 Then Exit Sub

        Dim acCurDb = EDs.DOC.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim geos As New List(Of Curve)
            For Each objId As ObjectId In acObjIdColl
                Dim acEnt As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                Dim _Line = TryCast(acEnt, Curve)
                ' Dimensions are not Curves, so TryCast leaves _Line as Nothing for them and they
                ' fall through to the dimension branches. Curves are kept only if they have bounds
                ' and a length above 10.
                If TypeOf (_Line) Is Curve AndAlso TryCast(_Line, Curve).Bounds.HasValue AndAlso TryCast(_Line, Curve).Length > 10 Then
                    geos.Add(TryCast(_Line, Curve))
                ElseIf TypeOf (acEnt) Is RotatedDimension Then
                    Dim dim1 = TryCast(acEnt, RotatedDimension)
                    ' A dimension becomes a temporary Line between its two extension-line points,
                    ' and only if its measurement exceeds 10.
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                ElseIf TypeOf (acEnt) Is AlignedDimension Then
                    Dim dim1 = TryCast(acEnt, AlignedDimension)
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                End If
            Next
            For Each ls In geos
                ' Each vertex is projected onto the axis and sorted by distance from the axis
                ' start, so the first and last projections are the extreme points. For example,
                ' vertices projecting to 1000, 4000 and 2500 along the axis give the segment from
                ' 1000 to 4000.
                Dim pts = ToList(ls.Coordinates).Select(Function(x) x.GetClosestPointTo(FLS.Line, False)).OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)).ToList
                ' Segments whose projections are 10 or less apart, such as a line crossing the
                ' axis at right angles, are dropped.
                If pts.Count >= 2 AndAlso pts(0).Dist2d(pts.Last) > 10 Then
                    AddWall(New Line(pts(0), pts.Last))
                End If
            Next
            ' The selected entities are only read here; AddWall receives new in-memory lines, so
            ' nothing is written to the drawing.
            acTrans.Commit()
        End Using
    End Sub

    Private Sub bDrawWall_Click(sender As Object, e As RoutedEventArgs)
        ' Same as picking a wall, except the polyline is written to the drawing.
        PickWall_Click(True)
    End Sub

    Private Sub bSelectDoor_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        ' Follows the selection pipeline of bSelectWall_Click, clearing doors first and ending in
        ' AddDoor.
        bClearDoor_Click(Nothing, Nothing)
        Dim acObjIdColl = EDs.Select(ED, 0, "*LINE,*DIMENSION")
        If acObjIdColl.Count = 0 Then Exit Sub

        Dim acCurDb = EDs.DOC.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim geos As New List(Of Curve)
            For Each objId As ObjectId In acObjIdColl
                Dim acEnt As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                Dim _Line = TryCast(acEnt, Curve)
                If TypeOf (_Line) Is Curve AndAlso TryCast(_Line, Curve).Bounds.HasValue AndAlso TryCast(_Line, Curve).Length > 10 Then
                    geos.Add(TryCast(_Line, Curve))
                ElseIf TypeOf (acEnt) Is RotatedDimension Then
                    Dim dim1 = TryCast(acEnt, RotatedDimension)
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                ElseIf TypeOf (acEnt) Is AlignedDimension Then
                    Dim dim1 = TryCast(acEnt, AlignedDimension)
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                End If
            Next
            For Each ls In geos
                Dim pts = ToList(ls.Coordinates).Select(Function(x) x.GetClosestPointTo(FLS.Line, False)).OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)).ToList
                If pts.Count >= 2 AndAlso pts(0).Dist2d(pts.Last) > 10 Then
                    AddDoor(New Line(pts(0), pts.Last))
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    Private Sub bDrawDoor_Click(sender As Object, e As RoutedEventArgs)
        ' Same as picking doors, except each polyline is written to the drawing.
        PickDoor_Click(True)
    End Sub

    Private Sub bSelectColumn_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Exit Sub
        End If
        ' Follows the same selection pipeline, ending in AddColumn, so a positive tbSoLuongTuong
        ' sets Count on every selected column.
        bClearColumn_Click(Nothing, Nothing)
        Dim acObjIdColl = EDs.Select(ED, 0, "*LINE,*DIMENSION")
        If acObjIdColl.Count = 0 Then Exit Sub

        Dim acCurDb = EDs.DOC.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim geos As New List(Of Curve)
            For Each objId As ObjectId In acObjIdColl
                Dim acEnt As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                Dim _Line = TryCast(acEnt, Curve)
                If TypeOf (_Line) Is Curve AndAlso TryCast(_Line, Curve).Bounds.HasValue AndAlso TryCast(_Line, Curve).Length > 10 Then
                    geos.Add(TryCast(_Line, Curve))
                ElseIf TypeOf (acEnt) Is RotatedDimension Then
                    Dim dim1 = TryCast(acEnt, RotatedDimension)
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                ElseIf TypeOf (acEnt) Is AlignedDimension Then
                    Dim dim1 = TryCast(acEnt, AlignedDimension)
                    If dim1.Measurement > 10 Then geos.Add(New Line(dim1.XLine1Point, dim1.XLine2Point))
                End If
            Next
            For Each ls In geos
                Dim pts = ToList(ls.Coordinates).Select(Function(x) x.GetClosestPointTo(FLS.Line, False)).OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)).ToList
                If pts.Count >= 2 AndAlso pts(0).Dist2d(pts.Last) > 10 Then
                    AddColumn(New Line(pts(0), pts.Last))
                End If
            Next
            acTrans.Commit()
        End Using
    End Sub

    Private Sub bDrawColumn_Click(sender As Object, e As RoutedEventArgs)
        ' Same as picking columns, except each polyline is written to the drawing.
        PickColumn_Click(True)
    End Sub
End Class
End Namespace
