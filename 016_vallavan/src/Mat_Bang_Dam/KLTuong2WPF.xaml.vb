' Collects walls, columns and doors of a floor plan against one reference axis line picked in the
' AutoCAD drawing, and shows them on a WPF panel. The axis is picked first into FLS, and every
' wall, column and door action refuses to run until FLS.Line is set. Picked or selected lines are
' projected onto the axis and stored as typed ItemSegment entries in FLS.Items, each with a
' thickness, a height and an elevation rectangle. After each addition the matching label is
' refreshed with the count and the total length in metres. Clear actions remove one type at a
' time, and the select actions call them first so that a new selection can replace the old set.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Partial Public Class KLTuong2WPF
    ''' <summary>
    ''' Shared state for the whole panel: Line, P01 and P02 hold the reference axis, and Items holds
    ''' every wall, column and door segment added against it.
    ''' </summary>
    Friend FLS As New ItemSegment
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        FullValue()
    End Sub

    ''' <summary>
    ''' Echoes the clicked control's tooltip to the command line, so the detail lists built into the
    ''' info labels can be read there; controls without a tooltip are ignored.
    ''' </summary>
    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim lb As Control = TryCast(sender, Control)
        If lb IsNot Nothing Then
            If lb.ToolTip IsNot Nothing Then
                EDs.WriteLine(vbLf & lb.ToolTip, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Always returns True. The first background assignment is overwritten at once, so the control
    ''' ends up LightSlateGray.
    ''' </summary>
    Public Function FullValue() As Boolean
        [Static].Background = Brushes.Red
        [Static].Background = Brushes.LightSlateGray

        Return True
    End Function
    Private Sub bPickGrid_Click(sender As Object, e As RoutedEventArgs)
        Dim ln As Line = GetLine(Curs.Editor)
        ' A cancelled pick, or a line of 10 drawing units or less, leaves the current axis
        ' unchanged.
        If ln IsNot Nothing AndAlso ln.Length > 10 Then
            FLS.Line = ln
            FLS.P01 = ln.StartPoint
            FLS.P02 = ln.EndPoint
            ' Lengths are taken as millimetres and shown in metres: a 6000 unit line gives "L=6"
            ' here, while the fixed format in the tooltip gives "6.00".
            lbGridInfor.Content = "L=" & Math.Round(ln.Length * 0.001, 2).ToString
            lbGridInfor.ToolTip = "Trục: " & tbTenSan.Text & " Chiều dài: " & (0.001 * ln.Length).ToString("0.00") & vbLf &
                 "P01/P02=" & ToXY(FLS.P01, FLS.P02)
            EDs.WriteLine(lbGridInfor.ToolTip, "")
        End If
    End Sub
    Private Sub bPickWall_Click(sender As Object, e As RoutedEventArgs)
        PickWall_Click(False)
    End Sub
    ''' <summary>
    ''' Adds a wall from a picked line. When toDatabase is True the outline polyline is also
    ''' appended to the drawing; otherwise it is built but not stored.
    ''' </summary>
    Private Sub PickWall_Click(Optional toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        Dim curEditor = Curs.Editor

        Dim ln As Autodesk.AutoCAD.DatabaseServices.Line = GetLine(curEditor)
        ' The Exit Do at the end makes this body run at most once, so each call takes a single
        ' wall, unlike the column and door loops that keep prompting until the pick returns
        ' Nothing.
        Do Until ln Is Nothing
            ' 256 is the AutoCAD ByLayer colour index.
            ln.ColorIndex = 256
            ' Layer setup and the optional database write happen under the document lock; AddWall
            ' runs after the lock is released because it only changes in-memory objects and the
            ' panel.
            Using DOC.LockDocument
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Wall", True, 4, "CONTINUOUS", False)
                Dim p As Polyline = Curves.FromVertexs(ln.StartPoint, ln.EndPoint)
                SetLayer(p, "LA.Wall")
                If toDatabase Then p.ToDatabase(Nothing, Nothing, -1)
            End Using
            AddWall(ln)
            Exit Do
        Loop

    End Sub
    ''' <summary>
    ''' Projects both ends onto the axis, extended past its ends, so the stored segment lies on the
    ''' axis line; ln itself is modified and kept as the segment's Line.
    ''' </summary>
    Private Sub AddWall(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)
        ' Thickness falls back to 220 when the box holds 1 or less or no number, and is then
        ' scaled to metres: 200 gives T = 0.2 and an empty box gives 0.22. Height is read as
        ' metres, with 3.3 used for values of 0.1 or less.
        FLS.Items.Add(New ItemSegment With {.P01 = ln.StartPoint, .P02 = ln.EndPoint,
                .Line = ln,
                              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
                              .H = If(ToDouble(tbChieuCao.Text, 0) > 0.1, ToDouble(tbChieuCao.Text, 0), 3.3),
                              .ItemSegmentType = ItemSegmentType.Wall})
        ' The elevation rectangle runs from the start point to a corner moved by the segment
        ' length and by H converted back to millimetres: a 4000 unit wall with the default height
        ' gives a 4000 by 3300 outline, with Dai = 4 and Rong = 3.3.
        FLS.Items.Last.Rectangle = New Rectangle With {.Curve = Curves.FromExtents(
            ln.StartPoint,
            ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
                .Dai = ln.Length * 0.001,
                .Rong = FLS.Items.Last.H,
                .HasValue = True
            }
        ' Only walls are summarised, ordered by the distance of their first point from the axis
        ' start so that the tooltip reads along the axis; the label shows the count and the total
        ' length in metres.
        Dim segs = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList
        If segs.Any Then
            lbWallInfors.Content = "SL=" & segs.Count & " L=" & (0.001 * segs.Sum(Function(x) x.Line.Length)).ToString("0.00")
            lbWallInfors.ToolTip = String.Join(vbLf, segs.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") &
                                    " Dày=" & x.T))
        End If
    End Sub

    Private Sub bPickColumn_Click(sender As Object, e As RoutedEventArgs)
        PickColumn_Click()
    End Sub

    ''' <summary>
    ''' Unlike the wall pick, this loop keeps asking for lines until the pick returns Nothing,
    ''' adding one column for each line.
    ''' </summary>
    Private Sub PickColumn_Click(Optional toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        Dim curEditor = Curs.Editor
        Dim ln As Autodesk.AutoCAD.DatabaseServices.Line = GetLine(curEditor)
        Do Until ln Is Nothing
            ln.ColorIndex = 256
            Using DOC.LockDocument
                ' Makes sure the LA.Column layer is available before the outline polyline is
                ' placed on it.
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Column", True, 1, "CONTINUOUS", False)
                Dim p As Polyline = Curves.FromVertexs(ln.StartPoint, ln.EndPoint)
                SetLayer(p, "LA.Column")
                If toDatabase Then p.ToDatabase(Nothing, Nothing, -1)
            End Using
            AddColumn(ln)
            ln = GetLine(curEditor)
        Loop
    End Sub
    ''' <summary>
    ''' Uses the same projection and the same thickness and height defaults as AddWall, including
    ''' the thickness read from the wall thickness box.
    ''' </summary>
    Private Sub AddColumn(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)
        FLS.Items.Add(New ItemSegment With {.P01 = ln.StartPoint, .P02 = ln.EndPoint,
                .Line = ln,
                              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
                              .H = If(ToDouble(tbChieuCao.Text, 0) > 0.1, ToDouble(tbChieuCao.Text, 0), 3.3),
                              .ItemSegmentType = ItemSegmentType.Column})
        ' Count is set only when the quantity box holds a positive integer; otherwise the value
        ' ItemSegment starts with is kept.
        If Maths.CInt(tbSoLuongTuong.Text, 0) > 0 Then
            FLS.Items.Last.Count = Maths.CInt(tbSoLuongTuong.Text, 0)
        End If
        FLS.Items.Last.Rectangle = New Rectangle With {.Curve = Curves.FromExtents(
            ln.StartPoint,
            ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
                .Dai = ln.Length * 0.001,
                .Rong = FLS.Items.Last.H,
                     .HasValue = True
            }
        ' Column tooltips list the height of each column, where the wall tooltips list thickness.
        Dim segs = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Column).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList
        If segs.Any Then
            lbColumnInfors.Content = "SL=" & segs.Count & " L=" & (0.001 * segs.Sum(Function(x) x.Line.Length)).ToString("0.00")
            lbColumnInfors.ToolTip = String.Join(vbLf, segs.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") &
                                        " Cao=" & x.H))
        End If
    End Sub
    Private Sub bPickDoor_Click(sender As Object, e As RoutedEventArgs)
        PickDoor_Click()
    End Sub
    ''' <summary>
    ''' Keeps picking door lines until the pick returns Nothing; toDatabase decides whether the
    ''' LA.Door outlines are written to the drawing.
    ''' </summary>
    Private Sub PickDoor_Click(Optional toDatabase As Boolean = False)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        Dim curEditor = Curs.Editor
        Dim ln As Autodesk.AutoCAD.DatabaseServices.Line = GetLine(curEditor)
        Do Until ln Is Nothing
            ln.ColorIndex = 256
            Using DOC.LockDocument
                AddLayer(HostApplicationServices.WorkingDatabase, "LA.Door", True, 11, "CONTINUOUS", False)
                Dim p As Polyline = Curves.FromVertexs(ln.StartPoint, ln.EndPoint)
                SetLayer(p, "LA.Door")
                If toDatabase Then p.ToDatabase(Nothing, Nothing, -1)
            End Using
            AddDoor(ln)
            ln = GetLine(curEditor)
        Loop
    End Sub
    ''' <summary>
    ''' Differs from AddColumn only in reading the height from the door height box, with the same
    ''' 3.3 fallback, and in storing no count.
    ''' </summary>
    Private Sub AddDoor(ByRef ln As Line)
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLS.Line, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLS.Line, True)
        FLS.Items.Add(New ItemSegment With {.P01 = ln.StartPoint, .P02 = ln.EndPoint,
                                            .Line = ln,
                              .T = 0.001 * If(ToDouble(tbChieuDayTuong.Text, 0) > 1, ToDouble(tbChieuDayTuong.Text, 0), 220),
                              .H = If(ToDouble(tbChieuCaoCua.Text, 0) > 0.1, ToDouble(tbChieuCaoCua.Text, 0), 3.3),
                              .ItemSegmentType = ItemSegmentType.Door})
        FLS.Items.Last.Rectangle = New Rectangle With {.Curve = Curves.FromExtents(
            ln.StartPoint,
            ln.StartPoint.Move(ln.Length, 1000 * FLS.Items.Last.H, 0)),
                .Dai = ln.Length * 0.001,
                .Rong = FLS.Items.Last.H,
                .HasValue = True
            }
        Dim segs = FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door).OrderBy(Function(x) x.P01.Dist2d(FLS.P01)).ToList
        If segs.Any Then
            lbDoorInfors.Content = "SL=" & segs.Count & " L=" & (0.001 * segs.Sum(Function(x) x.Line.Length)).ToString("0.00")
            lbDoorInfors.ToolTip = String.Join(vbLf, segs.Select(Function(x) "Chiều dài: " & (0.001 * x.Line.Length).ToString("0.00") &
                                        " Cao=" & x.H))
        End If
    End Sub
    Private Sub bClearWall_Click(sender As Object, e As RoutedEventArgs)
        ' The prompt appears only when walls exist, and only Yes removes them; No, Cancel or
        ' closing the box leaves both the list and the label as they are.
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Tường hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                lbWallInfors.Content = "Infor"
                lbWallInfors.ToolTip = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same confirm-then-remove flow as for walls, limited to column segments.
    ''' </summary>
    Private Sub bClearColumn_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Column).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Cột hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Column)
                lbColumnInfors.Content = "Infor"
                lbColumnInfors.ToolTip = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same confirm-then-remove flow as for walls, limited to door segments.
    ''' </summary>
    Private Sub bClearDoor_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door).Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa thông tin Cửa hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                FLS.Items.RemoveAll(Function(x) x.ItemSegmentType = ItemSegmentType.Door)
                lbDoorInfors.Content = "Infor"
                lbDoorInfors.ToolTip = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the thickness box with a picked line's length in drawing units, which the Add methods
    ''' later multiply by 0.001; picks of 10 units or less are ignored.
    ''' </summary>
    Private Sub bPickWallThickness_Click(sender As Object, e As RoutedEventArgs)
        Dim ln As Line = GetLine(Curs.Editor)
        If ln IsNot Nothing AndAlso ln.Length > 10 Then
            tbChieuDayTuong.Text = Math.Round(ln.Length, 2).ToString
        End If
    End Sub
    Private Sub xpander_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' Toggles the panel. While "+" is showing, Height becomes NaN so WPF sizes the panel to
        ' its content and the glyph turns to "-"; otherwise Height 0 collapses it.
        Me.Height = If(xpander.Content.ToString = "+", Double.NaN, 0)
        xpander.Content = If(xpander.Content.ToString() = "+", "-", "+")
    End Sub
    ''' <summary>
    ''' Builds walls from a window selection instead of single picks, so many walls can be added in
    ''' one step.
    ''' </summary>
    Private Sub bSelectWall_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        ' Clearing asks for confirmation; if the user declines, the old walls stay and the new
        ' ones are appended after them.
        bClearWall_Click(Nothing, Nothing)
        ' The filter uses DXF group 0 (entity type) with wildcards, so lines, polylines and any
        ' dimension type can be selected.
        Dim ids As List(Of ObjectId) = EDs.Select(ED, New Object() {0, "*LINE,*DIMENSION"})
        If ids.Count = 0 Then Exit Sub

        Dim db As Database = DOC.Database
        Using tran As Transaction = db.TransactionManager.StartTransaction()
            Dim curves As New List(Of Curve)
            For Each id As ObjectId In ids
                Dim obj = tran.GetObject(id, OpenMode.ForRead)

                ' Curve thường
                Dim c = TryCast(obj, Curve)
                ' Curves without bounds, or of 10 units or less, are skipped. Dimensions are not
                ' Curves, so they fall through to the checks below.
                If c IsNot Nothing AndAlso c.Bounds.HasValue AndAlso c.Length > 10 Then
                    curves.Add(c)
                    Continue For
                End If

                ' RotatedDimension
                Dim rd = TryCast(obj, RotatedDimension)
                If rd IsNot Nothing AndAlso rd.Measurement > 10 Then
                    ' A dimension is turned into a temporary Line between its two extension line
                    ' points; that Line is never added to the drawing.
                    Dim dimLine As New Line(rd.XLine1Point, rd.XLine2Point)
                    curves.Add(dimLine)
                    Continue For
                End If

                ' AlignedDimension
                Dim ad = TryCast(obj, AlignedDimension)
                If ad IsNot Nothing AndAlso ad.Measurement > 10 Then
                    Dim dimLine As New Line(ad.XLine1Point, ad.XLine2Point)
                    curves.Add(dimLine)
                End If
            Next

            For Each c As Curve In curves
                ' Each candidate's coordinates are projected onto the axis segment itself, not its
                ' extension, so points past the ends are clamped to them; after sorting along the
                ' axis, the first and last points give the span that is covered.
                Dim pts = TimGiaoCat.ToList(Coordinates(c)) _
                      .Select(Function(x) x.GetClosestPointTo(FLS.Line, False)) _
                      .OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)) _
                      .ToList
                If pts.Count < 2 Then Continue For
                ' Spans of 10 units or less are dropped; for example, a line crossing the axis at
                ' right angles projects both its ends to one point.
                If pts(0).Dist2d(pts.Last) > 10 Then
                    Dim lnNew = New Line(pts(0), pts.Last)
                    AddWall(lnNew)
                End If
            Next

            ' Objects were opened only for reading, so the commit just ends the transaction
            ' without changing the drawing.
            tran.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same single-wall pick, but the outline polyline is also written to the drawing.
    ''' </summary>
    Private Sub bDrawWall_Click(sender As Object, e As RoutedEventArgs)
        PickWall_Click(True)
    End Sub

    ''' <summary>
    ''' Mirrors the wall selection step by step, but adds each span through AddDoor.
    ''' </summary>
    Private Sub bSelectDoor_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        ' A declined confirmation keeps the existing doors, and the new ones are appended after
        ' them.
        bClearDoor_Click(Nothing, Nothing)
        Dim ids As List(Of ObjectId) = EDs.Select(ED, New Object() {0, "*LINE,*DIMENSION"})
        If ids.Count = 0 Then Exit Sub

        Dim db As Database = DOC.Database
        Using tran As Transaction = db.TransactionManager.StartTransaction()
            Dim curves As New List(Of Curve)
            For Each id As ObjectId In ids
                Dim obj = tran.GetObject(id, OpenMode.ForRead)

                ' Curve thường
                Dim c = TryCast(obj, Curve)
                If c IsNot Nothing AndAlso c.Bounds.HasValue AndAlso c.Length > 10 Then
                    curves.Add(c)
                    Continue For
                End If

                ' RotatedDimension
                Dim rd = TryCast(obj, RotatedDimension)
                If rd IsNot Nothing AndAlso rd.Measurement > 10 Then
                    Dim dimLine As New Line(rd.XLine1Point, rd.XLine2Point)
                    curves.Add(dimLine)
                    Continue For
                End If

                ' AlignedDimension
                Dim ad = TryCast(obj, AlignedDimension)
                If ad IsNot Nothing AndAlso ad.Measurement > 10 Then
                    Dim dimLine As New Line(ad.XLine1Point, ad.XLine2Point)
                    curves.Add(dimLine)
                End If
            Next

            For Each c As Curve In curves
                ' Projection, clamping and ordering are the same as in the wall selection.
                Dim pts = TimGiaoCat.ToList(Coordinates(c)) _
                      .Select(Function(x) x.GetClosestPointTo(FLS.Line, False)) _
                      .OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)) _
                      .ToList
                If pts.Count < 2 Then Continue For
                If pts(0).Dist2d(pts.Last) > 10 Then
                    Dim lnNew = New Line(pts(0), pts.Last)
                    AddDoor(lnNew)
                End If
            Next

            tran.Commit()
        End Using
    End Sub

    Private Sub bDrawDoor_Click(sender As Object, e As RoutedEventArgs)
        PickDoor_Click(True)
    End Sub

    ''' <summary>
    ''' Mirrors the wall selection step by step, but adds each span through AddColumn, which also
    ''' applies the quantity box.
    ''' </summary>
    Private Sub bSelectColumn_Click(sender As Object, e As RoutedEventArgs)
        If FLS.Line Is Nothing Then
            MessageBox.Show("Vui lòng Định vị trục trước khi thực hiện!", "Chương trình Mặt bằng dầm")
            Return
        End If
        ' A declined confirmation keeps the existing columns, and the new ones are appended after
        ' them.
        bClearColumn_Click(Nothing, Nothing)
        Dim ids As List(Of ObjectId) = EDs.Select(ED, New Object() {0, "*LINE,*DIMENSION"})
        If ids.Count = 0 Then Exit Sub

        Dim db As Database = DOC.Database
        Using tran As Transaction = db.TransactionManager.StartTransaction()
            Dim curves As New List(Of Curve)
            For Each id As ObjectId In ids
                Dim obj = tran.GetObject(id, OpenMode.ForRead)

                ' Curve thường
                Dim c = TryCast(obj, Curve)
                If c IsNot Nothing AndAlso c.Bounds.HasValue AndAlso c.Length > 10 Then
                    curves.Add(c)
                    Continue For
                End If

                ' RotatedDimension
                Dim rd = TryCast(obj, RotatedDimension)
                If rd IsNot Nothing AndAlso rd.Measurement > 10 Then
                    Dim dimLine As New Line(rd.XLine1Point, rd.XLine2Point)
                    curves.Add(dimLine)
                    Continue For
                End If

                ' AlignedDimension
                Dim ad = TryCast(obj, AlignedDimension)
                If ad IsNot Nothing AndAlso ad.Measurement > 10 Then
                    Dim dimLine As New Line(ad.XLine1Point, ad.XLine2Point)
                    curves.Add(dimLine)
                End If
            Next

            For Each c As Curve In curves
                Dim pts = TimGiaoCat.ToList(Coordinates(c)) _
                      .Select(Function(x) x.GetClosestPointTo(FLS.Line, False)) _
                      .OrderBy(Function(x) x.Dist2d(FLS.Line.StartPoint)) _
                      .ToList
                If pts.Count < 2 Then Continue For
                If pts(0).Dist2d(pts.Last) > 10 Then
                    Dim lnNew = New Line(pts(0), pts.Last)
                    AddColumn(lnNew)
                End If
            Next

            tran.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Column picking that also writes the LA.Column outline polylines to the drawing.
    ''' </summary>
    Private Sub bDrawColumn_Click(sender As Object, e As RoutedEventArgs)
        PickColumn_Click(True)
    End Sub
End Class
End Namespace
