' Lays out reinforcement for AutoCAD drawings: straight bars are placed across a footing outline
' by crossing test lines with it, their lengths are rounded up to 5-unit steps and grouped into
' marks, and each bar is then drawn as a polyline with a schedule record and a label. Every Add
' routine opens its own transaction on the active document's model space, appends one polyline and
' calls a labelling routine inside that transaction before committing. The length filter and the
' 5-unit rounding are repeated in Calc_Linear_Rebars, GroupLinearLengths and Draw_Linear_Rebars,
' and the mark lookup in Draw_Linear_Rebars works only while those copies agree.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Dim_Utils2
Imports vallavan.Seraphim
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

''' <summary>
''' Only shared members and no fields, so each call depends on its arguments, the active drawing and
''' module-level settings such as caochu_MD().
''' </summary>
Friend Class HelpPFD_TuyenTinh
    ''' <summary>
    ''' Builds a closed outline centred on (Xo, Yo) with overall size Lx by Ly. So_canh 1 gives the
    ''' plain rectangle, 2 cuts one corner and 3 cuts two corners; each cut runs Lx1 along the
    ''' horizontal edge and Ly1 along the vertical edge. Phuong_Ve picks which corners are cut. For
    ''' any So_canh or Phuong_Ve outside 1 to 4, no point is added and the polyline comes back with
    ''' no vertices. The result is not added to a database.
    ''' </summary>
    Public Shared Function Get_Pilecap_Boundary(So_canh As Integer, Phuong_Ve As Integer,
                                  Xo As Double, Yo As Double,
                                  Lx As Double, Ly As Double,
                                  Lx1 As Double, Ly1 As Double) As Polyline

        Dim pline As New Polyline()
        ' Example: Xo = 0 and Lx = 2000 give xmin = -1000 and xmax = 1000; with Lx1 = 300, a cut
        ' corner starts at x = -700 on the top or bottom edge.
        Dim xmin As Double = Xo - Lx / 2
        Dim xmax As Double = Xo + Lx / 2
        Dim ymin As Double = Yo - Ly / 2
        Dim ymax As Double = Yo + Ly / 2
        Dim pts As New List(Of Point2d)()

        ' Rectangle, vertices counter-clockwise from the bottom-left corner.
        If So_canh = 1 Then
            pts.Add(New Point2d(xmin, ymin))
            pts.Add(New Point2d(xmax, ymin))
            pts.Add(New Point2d(xmax, ymax))
            pts.Add(New Point2d(xmin, ymax))

        ElseIf So_canh = 2 Then
            ' One cut corner, the chamfer being the segment between the points offset by Lx1 and
            ' Ly1: 1 top-left, 2 top-right, 3 bottom-left, 4 bottom-right.
            If Phuong_Ve = 1 Then
                pts.Add(New Point2d(xmax, ymin))
                pts.Add(New Point2d(xmax, ymax))
                pts.Add(New Point2d(xmin + Lx1, ymax))
                pts.Add(New Point2d(xmin, ymax - Ly1))
                pts.Add(New Point2d(xmin, ymin))
            ElseIf Phuong_Ve = 2 Then
                pts.Add(New Point2d(xmin, ymin))
                pts.Add(New Point2d(xmax, ymin))
                pts.Add(New Point2d(xmax, ymax - Ly1))
                pts.Add(New Point2d(xmax - Lx1, ymax))
                pts.Add(New Point2d(xmin, ymax))
            ElseIf Phuong_Ve = 3 Then
                pts.Add(New Point2d(xmax, ymax))
                pts.Add(New Point2d(xmin, ymax))
                pts.Add(New Point2d(xmin, ymin + Ly1))
                pts.Add(New Point2d(xmin + Lx1, ymin))
                pts.Add(New Point2d(xmax, ymin))
            ElseIf Phuong_Ve = 4 Then
                pts.Add(New Point2d(xmin, ymax))
                pts.Add(New Point2d(xmin, ymin))
                pts.Add(New Point2d(xmax - Lx1, ymin))
                pts.Add(New Point2d(xmax, ymin + Ly1))
                pts.Add(New Point2d(xmax, ymax))
            End If

        ElseIf So_canh = 3 Then
            ' Two cut corners on one side: 1 both top corners, 2 both bottom corners, 3 both left
            ' corners, 4 both right corners.
            If Phuong_Ve = 1 Then
                pts.Add(New Point2d(xmin, ymin))
                pts.Add(New Point2d(xmax, ymin))
                pts.Add(New Point2d(xmax, ymax - Ly1))
                pts.Add(New Point2d(xmax - Lx1, ymax))
                pts.Add(New Point2d(xmin + Lx1, ymax))
                pts.Add(New Point2d(xmin, ymax - Ly1))
            ElseIf Phuong_Ve = 2 Then
                pts.Add(New Point2d(xmax, ymax))
                pts.Add(New Point2d(xmin, ymax))
                pts.Add(New Point2d(xmin, ymin + Ly1))
                pts.Add(New Point2d(xmin + Lx1, ymin))
                pts.Add(New Point2d(xmax - Lx1, ymin))
                pts.Add(New Point2d(xmax, ymin + Ly1))
            ElseIf Phuong_Ve = 3 Then
                pts.Add(New Point2d(xmax, ymin))
                pts.Add(New Point2d(xmax, ymax))
                pts.Add(New Point2d(xmin + Lx1, ymax))
                pts.Add(New Point2d(xmin, ymax - Ly1))
                pts.Add(New Point2d(xmin, ymin + Ly1))
                pts.Add(New Point2d(xmin + Lx1, ymin))
            ElseIf Phuong_Ve = 4 Then
                pts.Add(New Point2d(xmin, ymax))
                pts.Add(New Point2d(xmin, ymin))
                pts.Add(New Point2d(xmax - Lx1, ymin))
                pts.Add(New Point2d(xmax, ymin + Ly1))
                pts.Add(New Point2d(xmax, ymax - Ly1))
                pts.Add(New Point2d(xmax - Lx1, ymax))
            End If

        End If
        ' Points are appended in list order with zero bulge and width, so every edge is straight;
        ' Closed adds the edge from the last point back to the first.
        For i As Integer = 0 To pts.Count - 1
            pline.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        pline.Closed = True
        Return pline
    End Function

    ''' <summary>
    ''' Returns the clear length of each straight bar that fits inside boundary, in the order the
    ''' bars are laid. Phuong_Rai 1 lays horizontal bars stepped upward in Y; any other value lays
    ''' vertical bars stepped rightward in X. Each bar position is a long test line crossed with the
    ''' outline. Cover is taken off both the stepping range and each end of the bar.
    ''' </summary>
    Public Shared Function Calc_Linear_Rebars(boundary As Polyline,
                                Phuong_Rai As Integer,
                                spacing As Double,
                                cover As Double,
                                bend_length As Double) As List(Of Double)

        Dim lengths As New List(Of Double)()
        Dim extmin As Point3d = boundary.GeometricExtents.MinPoint
        Dim extmax As Point3d = boundary.GeometricExtents.MaxPoint

        If Phuong_Rai = 1 Then
            Dim ymin As Double = extmin.Y + cover
            Dim ymax As Double = extmax.Y - cover
            ' The count includes both ends of the range. Extents 1000 high, cover 50 and spacing
            ' 200 give ceil(900 / 200) + 1 = 6 lines at ymin + 0 to 1000. The sixth sits at
            ' extmin.Y + 1050, above the outline, finds no crossing and is dropped by the count
            ' check below.
            Dim n As Integer = CInt(Math.Ceiling((ymax - ymin) / spacing) + 1)
            For i As Integer = 0 To n - 1
                Dim yy As Double = ymin + i * spacing
                ' The test line overshoots the extents by 1000 on each side, so it spans the
                ' outline at this height; with OnBothOperands, only points lying on both the line
                ' and the outline are returned.
                Dim p1 As New Point3d(extmin.X - 1000, yy, 0)
                Dim p2 As New Point3d(extmax.X + 1000, yy, 0)
                Dim mPoint As New Point3dCollection  ' point list
                Using lineTest As New Line(p1, p2)
                    boundary.IntersectWith(lineTest, Intersect.OnBothOperands, mPoint, IntPtr.Zero, IntPtr.Zero)
                End Using
                ' A line that misses the outline, or only touches it at one point, yields fewer
                ' than two crossings and produces no bar.
                If mPoint.Count < 2 Then
                    Continue For
                End If
                ' Only the first two crossings are used. This gives the full chord across the
                ' outline when the line cuts it exactly twice, as for the rectangles and chamfered
                ' shapes from Get_Pilecap_Boundary.
                Dim fullLen As Double = mPoint(0).DistanceTo(mPoint(1))
                Dim st As Double = fullLen - 2 * cover
                ' Bars with a hook length above 49 are kept when the straight part exceeds half
                ' the hook, so hook 300 needs st > 150; other bars need st > 100.
                ' Draw_Linear_Rebars repeats this test, and the two must stay identical for the
                ' mark lookup there.
                If bend_length > 49 Then
                    If st > bend_length / 2 Then
                        lengths.Add(st)
                    End If
                Else
                    If st > 100 Then
                        lengths.Add(st)
                    End If
                End If
            Next
        Else
            ' Vertical-bar case: the same steps with X and Y swapped.
            Dim xmin As Double = extmin.X + cover
            Dim xmax As Double = extmax.X - cover
            Dim n As Integer = CInt(Math.Ceiling((xmax - xmin) / spacing) + 1)
            For i As Integer = 0 To n - 1
                Dim xx As Double = xmin + i * spacing
                Dim p1 As New Point3d(xx, extmin.Y - 1000, 0)
                Dim p2 As New Point3d(xx, extmax.Y + 1000, 0)
                Dim mPoint As New Point3dCollection  ' point list
                Using lineTest As New Line(p1, p2)
                    boundary.IntersectWith(lineTest, Intersect.OnBothOperands, mPoint, IntPtr.Zero, IntPtr.Zero)
                End Using
                If mPoint.Count < 2 Then
                    Continue For
                End If
                Dim fullLen As Double = mPoint(0).DistanceTo(mPoint(1))
                Dim st As Double = fullLen - 2 * cover
                If bend_length > 49 Then
                    If st > bend_length / 2 Then
                        lengths.Add(st)
                    End If
                Else
                    If st > 100 Then
                        lengths.Add(st)
                    End If
                End If
            Next
        End If
        Return lengths
    End Function

    ''' <summary>
    ''' Counts bars per rounded length. Each length is rounded up to the next multiple of 5, so 1201
    ''' to 1205 all become 1205 and 1200 stays 1200. The caller's list is sorted in place into
    ''' descending order, so keys are added longest first; the numbering loops in InsertLinearGroup
    ''' and Draw_Linear_Rebars follow the dictionary's enumeration order. An empty list gives an
    ''' empty dictionary.
    ''' </summary>
    Public Shared Function GroupLinearLengths(lengths As List(Of Double)) As Dictionary(Of Double, Integer)
        Dim dict As New Dictionary(Of Double, Integer)()
        lengths.Sort()
        lengths.Reverse()
        For Each l As Double In lengths
            Dim key As Double = Math.Ceiling(l / 5) * 5
            If dict.ContainsKey(key) Then
                dict(key) += 1
            Else
                dict.Add(key, 1)
            End If
        Next
        Return dict
    End Function

    ''' <summary>
    ''' Writes one schedule row per rounded-length group into TK_List2, starting at index TK_Num2 +
    ''' 1, and leaves TK_Num2 at the last index written; shStart receives the starting TK_Num2.
    ''' Example: TK_Num2 = 4 with groups 1205 (three bars) and 900 (two bars) fills rows 5 and 6,
    ''' named "4" and "5", with E_SL 3 and 2, and TK_Num2 ends at 6. TK_List2 must already have an
    ''' element at every index reached, and lengths is re-sorted.
    ''' </summary>
    Public Shared Sub InsertLinearGroup(ByRef TK_Num2 As Integer, TK_List2 As molThongKe2.Thong_Ke_Info(), _
                              lengths As List(Of Double), _
                              F As Integer, _
                              Bend_length As Double, _
                              symbol As Integer, typeType As Integer, ByRef shStart As Integer)

        Dim groupDict As Dictionary(Of Double, Integer) = GroupLinearLengths(lengths)
        Dim shlu As Integer = TK_Num2
        shStart = shlu
        For Each kv As KeyValuePair(Of Double, Integer) In groupDict
            TK_Num2 += 1

            ' Row names run one behind the row index, so the first group of a call is named after
            ' shStart.
            Dim shBar As String = CStr(TK_Num2 - 1)
            With TK_List2(TK_Num2)
                .A_Symbol = symbol
                .B_Name = shBar
                ' Bars with hooks above 49 take the caller's typeType and both hook lengths;
                ' otherwise the type is 1, and F_L1 and H_L3 keep whatever the element already
                ' held.
                .C_Type = If(Bend_length > 49, typeType, 1)
                .D_Fi = F
                .E_SL = kv.Value
                ' The key is already a multiple of 5, so it is stored as the rounded scheduled
                ' length.
                .G_L2 = CInt(kv.Key)
                If Bend_length > 49 Then
                    .F_L1 = CInt(Bend_length)
                    .H_L3 = CInt(Bend_length)
                End If
            End With
        Next kv
    End Sub

    ''' <summary>
    ''' Draws every bar that Calc_Linear_Rebars would keep, not on the footing itself but as a stack
    ''' of bar shapes outside its extents. Each is labelled with a mark shared by all bars of the
    ''' same rounded length. Bars with bend_length above 49 are drawn as hooked bars on Layer; the
    ''' others are drawn as straight bars, whose routine takes no layer. Every bar is committed in
    ''' its own transaction, so a failure in one bar does not undo those already drawn.
    ''' </summary>
    Public Shared Sub Draw_Linear_Rebars(boundary As Polyline, Phuong_Rai As Integer,
                               spacing As Double, cover As Double,
                                  bend_length As Double,
                                  ToB As String,
                               Layer As String, Ten_dai As String, SLCK As Integer,
                                  F As Integer, baseSoHieu As String, Optional ShiftOffset As Double = 0)

        ' Lengths are computed here only to build the mark table; the drawing loop below
        ' recomputes each crossing itself.
        Dim lengths As List(Of Double) = Calc_Linear_Rebars(boundary, Phuong_Rai, spacing, cover, bend_length)

        Dim groupDict As Dictionary(Of Double, Integer) = GroupLinearLengths(lengths)
        Dim dict2 As New Dictionary(Of Double, String)()
        Dim shHieuCounter As Integer = 0
        ' Marks are numbered upward from baseSoHieu in group order, longest first; if baseSoHieu
        ' is not an integer, TryParse leaves 0 and numbering starts at 0. Example: baseSoHieu "7"
        ' with groups 1205 and 900 maps 1205 to "7" and 900 to "8".
        Integer.TryParse(baseSoHieu, shHieuCounter)
        For Each kv As KeyValuePair(Of Double, Integer) In groupDict
            dict2.Add(kv.Key, shHieuCounter.ToString())
            shHieuCounter += 1
        Next kv

        Dim extmin As Point3d = boundary.GeometricExtents.MinPoint
        Dim extmax As Point3d = boundary.GeometricExtents.MaxPoint
        If Phuong_Rai = 1 Then
            Dim ymin As Double = extmin.Y + cover
            Dim ymax As Double = extmax.Y - cover
            Dim N As Integer = CInt(Math.Ceiling((ymax - ymin) / spacing) + 1)
            ' m counts only the bars actually drawn, so skipped positions leave no gap in the
            ' stack.
            Dim m As Integer = 0
            For i As Integer = 0 To N - 1
                Dim yy As Double = ymin + i * spacing
                Dim p1 As New Point3d(extmin.X - 1000, yy, 0)
                Dim p2 As New Point3d(extmax.X + 1000, yy, 0)
                Dim mPoint As New Point3dCollection  ' point list
                Using lineTest As New Line(p1, p2)
                    boundary.IntersectWith(lineTest, Intersect.OnBothOperands, mPoint, IntPtr.Zero, IntPtr.Zero)
                End Using
                If mPoint.Count < 2 Then
                    Continue For
                End If
                Dim fullLen As Double = mPoint(0).DistanceTo(mPoint(1))
                Dim st As Double = fullLen - 2 * cover
                Dim ok As Boolean = False
                If bend_length > 49 Then
                    ok = (st > bend_length / 2)
                Else
                    ok = (st > 100)
                End If
                If ok = True Then
                    ' The drawn bar spans the chord inset by cover at each end, so its length
                    ' equals st.
                    Dim xA As Double = Math.Min(mPoint(0).X, mPoint(1).X) + cover
                    Dim xB As Double = Math.Max(mPoint(0).X, mPoint(1).X) - cover
                    ' Here xTT holds the Y level of the drawn bar: 1000 above the outline plus
                    ' ShiftOffset, with each further bar 3 text heights higher. With caochu_MD() =
                    ' 250, the third drawn bar (m = 2) sits 1500 above the first.
                    Dim xTT As Double = extmax.Y + 1000 + ShiftOffset + (m * 3 * caochu_MD())
                    ' Uses the same rounding as GroupLinearLengths, so every kept bar finds its
                    ' mark in dict2; baseSoHieu is only a fallback.
                    Dim groupKey As Double = Math.Ceiling(st / 5) * 5
                    Dim groupedShHieu As String = baseSoHieu
                    If dict2.ContainsKey(groupKey) Then
                        groupedShHieu = dict2(groupKey)
                    End If
                    ' The hooked routine receives ToB, so its legs point up for "T" and down for
                    ' "B"; the straight routine uses ToB for the direction of its end ticks. Both
                    ' get F as the diameter and one bar per shape.
                    If bend_length > 49 Then
                        AddTH9_MOC_TuyenTinh(0, 0, xA, xTT, xB, xTT, bend_length, ToB, Layer, Ten_dai, SLCK, groupedShHieu, F, 1, "MIVELIA.MBD.TCT.MB")
                    Else
                        AddTH2_TuyenTinh(0, 0, xA, xTT, xB, xTT, ToB, Ten_dai, SLCK, groupedShHieu, F, 1, "MIVELIA.MBD.TCT.MB")
                    End If
                    m += 1
                End If
            Next
        Else
            Dim xmin As Double = extmin.X + cover
            Dim xmax As Double = extmax.X - cover
            Dim N As Integer = CInt(Math.Ceiling((xmax - xmin) / spacing) + 1)
            Dim m As Integer = 0
            For i As Integer = 0 To N - 1
                Dim xx As Double = xmin + i * spacing
                Dim p1 As New Point3d(xx, extmin.Y - 1000, 0)
                Dim p2 As New Point3d(xx, extmax.Y + 1000, 0)
                Dim mPoint As New Point3dCollection  ' point list
                Using lineTest As New Line(p1, p2)
                    boundary.IntersectWith(lineTest, Intersect.OnBothOperands, mPoint, IntPtr.Zero, IntPtr.Zero)
                End Using
                If mPoint.Count < 2 Then
                    Continue For
                End If
                Dim fullLen As Double = mPoint(0).DistanceTo(mPoint(1))
                Dim st As Double = fullLen - 2 * cover
                Dim ok As Boolean = False
                If bend_length > 49 Then
                    ok = (st > bend_length / 2)
                Else
                    ok = (st > 100)
                End If
                If ok = True Then
                    ' Ends are ordered so yA is below yB; the hooked routine builds its legs
                    ' assuming the first end is the lower one.
                    Dim yA As Double = Math.Min(mPoint(0).Y, mPoint(1).Y) + cover
                    Dim yB As Double = Math.Max(mPoint(0).Y, mPoint(1).Y) - cover
                    Dim xTT As Double
                    ' Vertical bars are stacked to the right of the outline when ToB is "R" and to
                    ' the left for any other value, moving further out by 3 text heights per drawn
                    ' bar.
                    If ToB = "R" Then
                        xTT = extmax.X + 1000 + ShiftOffset + (m * 3 * caochu_MD())
                    Else
                        xTT = extmin.X - 1000 - ShiftOffset - (m * 3 * caochu_MD())
                    End If
                    Dim groupKey As Double = Math.Ceiling(st / 5) * 5
                    Dim groupedShHieu As String = baseSoHieu
                    If dict2.ContainsKey(groupKey) Then
                        groupedShHieu = dict2(groupKey)
                    End If
                    If bend_length > 49 Then
                        AddTH9_MOC_TuyenTinh(0, 0, xTT, yA, xTT, yB, bend_length, ToB, Layer, Ten_dai, SLCK, groupedShHieu, F, 1, "MIVELIA.MBD.TCT.MB")
                    Else
                        AddTH2_TuyenTinh(0, 0, xTT, yA, xTT, yB, ToB, Ten_dai, SLCK, groupedShHieu, F, 1, "MIVELIA.MBD.TCT.MB")
                    End If
                    m += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Labels a bar curve at its midpoint with a circled mark (SH) and a text "SL1%%cDK[aA]-L=DAI",
    ''' where %%c is AutoCAD's diameter symbol code. All three entities carry extended data linking
    ''' them to cv's ObjectId. Nothing is drawn when the curve is 5 units or shorter, or when SH,
    ''' DK, SL1 and DAI are all empty or zero. It writes into the caller's transaction and block
    ''' record and does not commit.
    ''' </summary>
    Public Shared Sub TaoGhiChu_TuyenTinh(st As Tao_Thep.SteelInfor, cv As Curve, tr As Transaction, btr As BlockTableRecord)
        Dim cc As Double = CDbl(caochu_MD())
        Khoi_Tao_Dim_Style_Htext(CInt(cc))
        Dim lstEnt As New List(Of Entity)
        If cv.Length > 5 Then
            If st.SH <> "" OrElse CDbl(st.DK) > 0 OrElse CDbl(st.SL1) > 0 OrElse st.DAI <> "" Then
                ' ptEndCurve is the midpoint; the second point lies 10 units further along, capped
                ' at the end of the curve.
                Dim dq = cv.Length * 0.5
                Dim ptEndCurve = cv.GetPointAtDist(dq)
                Dim pointAtDimention = cv.GetPointAtDist(Math.Min(cv.Length, cv.Length * 0.5 + 10))
                Dim pointPow = cv.GetPointAtDist(cv.Length * 0.5)

                ' Swaps the two points so vec runs left to right, or upward when the bar is
                ' vertical within 0.1 in X; text rotated by vec's angle then never reads upside
                ' down.
                If pointPow.X > pointAtDimention.X Or ((Maths.Eq(pointPow.X, pointAtDimention.X, 0.1)) And pointPow.Y > pointAtDimention.Y) Then
                    pointPow = pointAtDimention
                    pointAtDimention = ptEndCurve
                End If

                Dim vec = pointPow.GetVectorTo(pointAtDimention).GetNormal

                ' Extra guard: a direction still pointing straight down within tolerance is
                ' flipped to +Y.
                If vec.IsCodirectionalTo(-Vector3d.YAxis, New Tolerance(0.1, 0.1)) Then
                    vec = Vector3d.YAxis
                End If

                ' vec2 is vec turned 90 degrees clockwise. For a left-to-right bar, vec2 points
                ' down, so the circle starts one text height below the midpoint.
                Dim vec2 = vec.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
                Dim c As New Circle(ptEndCurve + vec2 * cc, Vector3d.ZAxis, cc)
                Call SetLayer(c, LA_KHAC)
                Call AddXdata(c, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
                c.ToDatabase(tr, btr)
                lstEnt.Add(c)
                'ghi ten cu kien
                Dim txt As New DBText
                txt.Height = cc
                ' A missing mark shows as "???" in colour 1 instead of ByLayer (256), so
                ' unlabelled bars stand out.
                txt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
                SetTextStyle(txt, "STEXT")
                Call SetLayer(txt, LA_TEXT)
                txt.VerticalMode = TextVerticalMode.TextVerticalMid
                txt.HorizontalMode = TextHorizontalMode.TextCenter
                txt.Position = c.Center
                txt.AlignmentPoint = c.Center
                txt.Rotation = vec.AngleOnPlane(New Plane())
                txt.WidthFactor = 0.7
                txt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
                Call AddXdata(txt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
                txt.ToDatabase(tr, btr)
                lstEnt.Add(txt)
                'ghi sl va dk
                With txt
                    ' The quantity text starts as a copy of the mark text, inheriting height,
                    ' style, layer, width factor and rotation; a DK below 2 is drawn in colour 1.
                    Dim txt1 As DBText = TryCast(txt.Clone(), DBText)
                    txt1.HorizontalMode = TextHorizontalMode.TextCenter
                    txt1.VerticalMode = TextVerticalMode.TextBottom
                    txt1.TextString = st.SL1 & "%%c" & st.DK &
                                  If(String.IsNullOrEmpty(st.A), "", "a" & st.A) &
                                   "-L=" & Mat_Bang_Dam.Maths.CDouble(st.DAI, 0).ToString("0")
                    txt1.AlignmentPoint = ptEndCurve
                    txt1.VerticalMode = TextVerticalMode.TextVerticalMid
                    txt1.ColorIndex = If(CDbl(st.DK) < 2, 1, 256)
                    Call AddXdata(txt1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
                    txt1.ToDatabase(tr, btr)
                    lstEnt.Add(txt1)
                    ' An unrotated copy is measured only to get the text width w for placing the
                    ' circle.
                    Dim txt11 As DBText = TryCast(txt1.Clone(), DBText)
                    txt11.Rotation = 0
                    Dim w As Double = txt11.Bounds.Value.Width
                    ' The circle moves back along the bar direction by half the text width, plus
                    ' its radius, plus 0.25 text height. It then moves 1.1 text heights to the
                    ' left of the bar direction, so it sits just before the centred quantity text
                    ' with a 0.25 text-height gap. For a horizontal bar with cc = 250 and w =
                    ' 2000, the circle centre ends 1312.5 left of and 275 above the midpoint.
                    c.Center = txt1.AlignmentPoint.Polar(txt1.Rotation + Math.PI, w / 2 + c.Radius + 0.25 * cc).Polar(txt1.Rotation + Math.PI / 2, 1.1 * cc)
                    ' Inside the With block, this moves the mark text, not txt1, onto the circle's
                    ' new centre.
                    .AlignmentPoint = c.Center

                    ' Subtracting vec2 * 1.1 * cc gives the same sideways offset used for the
                    ' circle, so the quantity text and the circle share one centre line.
                    txt1.AlignmentPoint = ptEndCurve - vec2 * 1.1 * cc
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a straight bar from (x1, y1) to (x2, y2), shifted by (x0, y0), as a four-vertex
    ''' polyline on layer LA_TC() with a 25 by 25 diagonal tick at each end. It then stores a "TH.2"
    ''' SteelInfor record and xmb extended data on the bar and labels it with TaoGhiChu_TuyenTinh.
    ''' Any exception is caught and ignored; since Commit is then not reached, disposing the
    ''' transaction discards everything this call created.
    ''' </summary>
    Public Shared Sub AddTH2_TuyenTinh(ByVal x0 As Double,
                        ByVal y0 As Double,
                                ByVal x1 As Double,
                                ByVal y1 As Double,
                                ByVal x2 As Double,
                                ByVal y2 As Double,
                         ByVal ToB As String,
                         ByVal TENCK As String,
                         ByVal SLCK As Double,
                         ByVal SH As String,
                         ByVal DK As Double,
                         ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim x_1, y_1, x_2, y_2 As Double
        ' Tick offsets for a bar given left to right, or bottom to top: "B" ticks rise inward, "T"
        ' ticks drop inward, "L" ticks point right and "R" ticks point left, each turned toward
        ' the middle of the bar. Any other ToB leaves all offsets at 0, so the tick vertices
        ' coincide with the bar ends.
        If ToB = "B" Then
            x_1 = 25
            y_1 = 25
            x_2 = -25
            y_2 = 25
        ElseIf ToB = "T" Then
            x_1 = 25
            y_1 = -25
            x_2 = -25
            y_2 = -25
        ElseIf ToB = "L" Then
            x_1 = 25
            y_1 = 25
            x_2 = 25
            y_2 = -25
        ElseIf ToB = "R" Then
            x_1 = -25
            y_1 = 25
            x_2 = -25
            y_2 = -25
        End If
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document _
                = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                db.TransactionManager.StartTransaction()
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                    tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = _
                    tr.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                                 Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                Dim c = New Polyline()

                c.SetDatabaseDefaults()

                ' Vertex order: start tick, bar start, bar end, end tick.
                c.AddVertexAt(0, New Point2d(x1 + x_1 + x0, y1 + y_1 + y0), 0, 0, 0)
                c.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                c.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                c.AddVertexAt(3, New Point2d(x2 + x_2 + x0, y2 + y_2 + y0), 0, 0, 0)
                c.SetStartWidthAt(3, 0)
                c.SetEndWidthAt(3, 0)
                c.Layer = LA_TC()
                c.Closed = False

                Dim dai As Double
                ' The scheduled length is the rounded DaiAB of the two bar ends only, without the
                ' ticks. SLA is the total count: SLCK members times SL bars each.
                dai = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                Dim st As New Tao_Thep.SteelInfor With {
                    .Block = "TH.2",
                    .L2 = dai,
                    .DAI = dai.ToString("0"),
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                                    .DK = DK, .SL1 = SL
                }
                If st.IsNN Then
                    st.SaveTo(c)
                End If

                If xmb.IsNN Then
                    Call Xdatas.AddXdata(c, xmb, "")
                End If
                btr.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)

                TaoGhiChu_TuyenTinh(st, c, tr, btr)

                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a bar with a hook leg of length MOC at each end, bent with radius 20, as an
    ''' eight-vertex polyline on layer Lay. It stores a "TH.9" record with L1 = L3 = MOC, L2 =
    ''' rounded DaiAB of the ends and DAI = MOC + L2 + MOC, adds xmb extended data and labels the
    ''' bar. For "T" or "B", ToB expects a horizontal bar with x1 &lt; x2; for "R" or "L", it
    ''' expects a vertical bar with y1 &lt; y2. Exceptions are swallowed as in AddTH2_TuyenTinh.
    ''' </summary>
    Public Shared Sub AddTH9_MOC_TuyenTinh(ByVal x0 As Double,
                        ByVal y0 As Double,
                                ByVal x1 As Double,
                                ByVal y1 As Double,
                                ByVal x2 As Double,
                                ByVal y2 As Double,
                                    ByVal MOC As Double,
                             ByVal ToB As String,
                                ByVal Lay As String,
                                    ByVal TENCK As String,
                                    ByVal SLCK As Double,
                                    ByVal SH As String,
                                    ByVal DK As Double,
                                    ByVal SL As Double,
                                    Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document _
                = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                db.TransactionManager.StartTransaction()
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                    tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = _
                    tr.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                                 Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim R, a1, x_1, y_1, x1_cong, y1_cong, x2_tru, y2_tru, x2_cong, y2_cong _
                    , x3_tru, y3_tru, x3_cong, y3_cong, x4_tru, y4_tru, tung_do As Double
                R = 20
                Dim doGiacHoi As Double
                ' For "T" the path starts with an inward tick at (x1 + R, y1 + MOC - R), then the
                ' leg top (x1, y1 + MOC). It goes down to (x1, y1 + R) and arcs to (x1 + R, y1),
                ' then runs to (x2 - R, y1) and arcs up to (x2, y1 + R). It rises to (x2, y1 +
                ' MOC) and ticks in to (x2 - R, y1 + MOC - R). Example: x1 = 0, y1 = 0, MOC = 300
                ' starts (20, 280), (0, 300), (0, 20), (20, 0).
                If ToB = "T" Then
                    x1_cong = x1 + R
                    y1_cong = y1 + MOC - R
                    x_1 = x1
                    y_1 = y1 + MOC

                    x2_tru = x_1
                    y2_tru = y1 + R

                    x2_cong = x1_cong
                    y2_cong = y1
                    x3_tru = x2 - R
                    y3_tru = y2_cong

                    x3_cong = x2
                    y3_cong = y2_tru

                    x4_tru = x3_cong
                    y4_tru = y_1

                    tung_do = y1_cong
                    a1 = x3_tru
                    ' The bulge is about tan(22.5 degrees), which makes the two bent segments
                    ' quarter circles. It is positive because the path turns counter-clockwise at
                    ' both bends when the legs point up.
                    doGiacHoi = 0.41421123542850447
                ElseIf ToB = "B" Then
                    x1_cong = x1 + R
                    y1_cong = y1 - MOC + R
                    x_1 = x1
                    y_1 = y1 - MOC

                    x2_tru = x_1
                    y2_tru = y1 - R

                    x2_cong = x1_cong
                    y2_cong = y1
                    x3_tru = x2 - R
                    y3_tru = y2_cong

                    x3_cong = x2
                    y3_cong = y2_tru

                    x4_tru = x3_cong
                    y4_tru = y_1

                    tung_do = y1_cong
                    a1 = x3_tru
                    ' Legs point down, so the path turns clockwise and the bulge is negative.
                    doGiacHoi = -0.41421123542850447

                ElseIf ToB = "R" Then
                    ' Vertical variant: legs run toward +X from both ends while the bar itself
                    ' stays on x = x1, and the last vertex (a1, tung_do) is the inward tick below
                    ' the top leg.
                    x1_cong = x1 + MOC - R
                    y1_cong = y1 + R
                    x_1 = x1 + MOC
                    y_1 = y1
                    x2_tru = x1 + R
                    y2_tru = y_1

                    x2_cong = x1
                    y2_cong = y1_cong

                    x3_tru = x2_cong
                    y3_tru = y2 - R

                    x3_cong = x2_tru
                    y3_cong = y2

                    x4_tru = x_1
                    y4_tru = y3_cong


                    tung_do = y3_tru
                    a1 = x1_cong
                    ' The path turns clockwise at both bends here, hence the negative bulge; "L"
                    ' mirrors this with a positive one.
                    doGiacHoi = -0.41421123542850447

                ElseIf ToB = "L" Then
                    x1_cong = x1 - MOC + R
                    y1_cong = y1 + R
                    x_1 = x1 - MOC
                    y_1 = y1
                    x2_tru = x1 - R
                    y2_tru = y_1

                    x2_cong = x1
                    y2_cong = y1_cong

                    x3_tru = x2_cong
                    y3_tru = y2 - R

                    x3_cong = x2_tru
                    y3_cong = y2

                    x4_tru = x_1
                    y4_tru = y3_cong

                    tung_do = y3_tru
                    a1 = x1_cong
                    doGiacHoi = 0.41421123542850447

                End If

                ' With a ToB other than T, B, R or L, every offset variable stays 0, so all
                ' vertices fall on (x0, y0) while the record still uses MOC and DaiAB.
                Dim c = New Polyline()

                c.SetDatabaseDefaults()

                c.AddVertexAt(0, New Point2d(x0 + x1_cong, y0 + y1_cong), 0, 0, 0)
                c.AddVertexAt(1, New Point2d(x0 + x_1, y0 + y_1), 0, 0, 0)
                c.AddVertexAt(2, New Point2d(x0 + x2_tru, y0 + y2_tru), 0, 0, 0)
                c.AddVertexAt(3, New Point2d(x0 + x2_cong, y0 + y2_cong), 0, 0, 0)
                c.AddVertexAt(4, New Point2d(x0 + x3_tru, y0 + y3_tru), 0, 0, 0)
                c.AddVertexAt(5, New Point2d(x0 + x3_cong, y0 + y3_cong), 0, 0, 0)
                c.AddVertexAt(6, New Point2d(x0 + x4_tru, y0 + y4_tru), 0, 0, 0)
                c.AddVertexAt(7, New Point2d(x0 + a1, y0 + tung_do), 0, 0, 0)
                ' Bulges sit on vertices 2 and 4, the starts of the two bend segments; every other
                ' segment is straight.
                c.SetBulgeAt(2, doGiacHoi)
                c.SetBulgeAt(4, doGiacHoi)
                c.SetStartWidthAt(7, 0)
                c.SetEndWidthAt(7, 0)
                c.Layer = Lay
                c.Closed = False

                Dim dai As Double
                dai = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                Dim st As New Tao_Thep.SteelInfor With {
                    .Block = "TH.9",
                    .L1 = MOC,
                    .L2 = dai,
                    .L3 = MOC,
                    .DAI = (MOC + dai + MOC).ToString("0"),
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                If st.IsNN Then
                    st.SaveTo(c)
                End If
                If xmb.IsNN Then
                    Call Xdatas.AddXdata(c, xmb, "")
                End If
                btr.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)

                TaoGhiChu_TuyenTinh(st, c, tr, btr)

                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the shop detail for column starter bars beside a footing centred at (Xo, Yo): two
    ''' L-shaped vertical bars and one closed tie, laid out from right to left at the left of the
    ''' footing, 3 text heights apart. Footing data comes from the first row of Data_Pilecap_Table,
    ''' and column data from the Data_Column_Table row with the largest cx, so both tables need at
    ''' least one row.
    ''' </summary>
    Public Shared Sub Draw_Column_Rebar_ShopDrawing(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim Lx_Cocot = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("lx"))
        Dim Ly_Cocot = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly"))
        Dim Chieu_Cao_Dai_Mong = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h"))
        Dim h_chon_cot_thep = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h_cocot"))

        Dim SLCK_dai_mong = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("slck_dai_mong"))
        Dim Label_dai_mong As String = CStr(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("label"))
        Dim L_neo = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("lap_lenght"))
        Dim is_lap_at_bottom = CBool(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("is_lap_at_bottom"))
        Dim cao_trinh_dinh = CInt(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ht"))

        '--------- MẶT BẰNG CHỌN THÉP HÌNH CHỮ NHẬT ------------
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(Lx_Cocot, Ly_Cocot)
        End If
        Dim IDRow = molSYS_VAR2.Data_Column_Table.Select("", "cx DESC")(0)
        Dim lx_cot = CInt(IDRow("cx"))
        Dim ly_cot = CInt(IDRow("cy"))
        Dim ncx = CInt(IDRow("ncx"))
        Dim ncy = CInt(IDRow("ncy"))

        Dim N_Canh = CInt(IDRow("is_single"))
        Dim F1 = CInt(IDRow("f1"))
        Dim SH1 = CInt(IDRow("sh1"))

        Dim F2 = CInt(IDRow("f2"))
        Dim SH2 = CInt(IDRow("sh2"))

        Dim F3 = CInt(IDRow("f3"))
        Dim a3 = CInt(IDRow("a3"))
        Dim SH3 = CInt(IDRow("sh3"))

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx_cot, ly_cot)
        End If

        Dim h_nen_mong As Integer
        Dim h_noi_buoc As Integer

        ' Bar tops above Yo when lapped at the bottom: h_nen_mong = L_neo * F1 + h_chon_cot_thep,
        ' and h_noi_buoc doubles the lap. With L_neo = 40, F1 = 20 and h_cocot = 300, these are
        ' 1100 and 1900.
        h_nen_mong = L_neo * F1 + h_chon_cot_thep
        h_noi_buoc = 2 * L_neo * F1 + h_chon_cot_thep
        ' Otherwise both are measured from half of ht: ht = 1500 with the same values gives 750 -
        ' 100 + 300 = 950 and 750 + 900 + 300 = 1950. The "/" yields a Double that is converted
        ' implicitly when assigned to Integer.
        If is_lap_at_bottom = False Then
            h_nen_mong = cao_trinh_dinh / 2 - 5 * F1 + h_chon_cot_thep
            h_noi_buoc = cao_trinh_dinh / 2 + (L_neo + 5) * F1 + h_chon_cot_thep
        End If

        ' Number of bars round the edge of an ncx by ncy layout, corners counted once: 4 by 3
        ' gives 8 + 6 - 4 = 10. Each L-bar drawing below carries half of them, here 5.
        Dim chu_vi_cot As Integer = 2 * ncx + 2 * ncy - 4

        Dim caoChu As Double = CDbl(caochu_MD())
        Dim bm_C_J = 3 * caoChu

        ' Bars are placed 1000 left of the footing's left face, with their foot level 100 plus
        ' bv_thep() above the footing underside at Yo - h.
        Dim x_oTH As Double = Xo - Lx_Cocot / 2 - 1000
        Dim y_oTH As Double = Yo - Chieu_Cao_Dai_Mong + 100 + bv_thep()
        Dim count As Integer = 0
        ' A non-zero is_single gives two bars of mark SH1 and diameter F1, both reaching
        ' h_nen_mong, one with its foot turned right and one left. A zero gives first the taller
        ' SH2/F2 bar to h_noi_buoc with its foot right, then the SH1/F1 bar with its foot left.
        If N_Canh <> 0 Then
            Call AddLBarY_TuyenTinh(x_oTH - count * bm_C_J, CDbl(Yo + h_nen_mong),
                                            y_oTH, False, Label_dai_mong,
                                           SLCK_dai_mong,
                                           SH1.ToString(),
                                           F1,
                                           chu_vi_cot / 2)
            count += 1
            Call AddLBarY_TuyenTinh(x_oTH - count * bm_C_J, CDbl(Yo + h_nen_mong),
                                            y_oTH, True, Label_dai_mong,
                                           SLCK_dai_mong,
                                           SH1.ToString(),
                                           F1,
                                           chu_vi_cot / 2)
            count += 1
        Else
            Call AddLBarY_TuyenTinh(x_oTH - count * bm_C_J, CDbl(Yo + h_noi_buoc),
                                          y_oTH, False, Label_dai_mong,
                                         SLCK_dai_mong,
                                         SH2.ToString(),
                                         F2,
                                         chu_vi_cot / 2)
            count += 1
            Call AddLBarY_TuyenTinh(x_oTH - count * bm_C_J, CDbl(Yo + h_nen_mong),
                                            y_oTH, True, Label_dai_mong,
                                           SLCK_dai_mong,
                                           SH1.ToString(),
                                           F1,
                                           chu_vi_cot / 2)
            count += 1
        End If

        ' Draw Bottom plan
        count += 1

        ' The extra count step leaves one empty slot, so the tie sits at the fourth position, 3 *
        ' bm_C_J left of the first bar.
        Dim x_oTBT As Double = x_oTH - count * bm_C_J
        ' Tie size is the column size less the cover bv_thep() on each side; it is drawn with its
        ' lower-left corner at (x_oTBT, Yo) and no further cover.
        Dim x_ntBT As Double = lx_cot - 2 * bv_thep()
        Dim y_ntBT As Double = ly_cot - 2 * bv_thep()

        ' Number of ties over the starter height less 200, at spacing a3, both ends counted:
        ' h_cocot 300, h 1000 and a3 200 give Int(1100 / 200) + 1 = 6.
        Dim So_Buoc_BT As Double = Int((h_chon_cot_thep + Chieu_Cao_Dai_Mong - 200) / a3) + 1
        AddTH14_TuyenTinh(x_oTBT,
                           CDbl(Yo), 0, 0, x_ntBT, y_ntBT, 0,
                          Label_dai_mong,
                                           SLCK_dai_mong, SH3.ToString(), F3, So_Buoc_BT)

    End Sub

    ''' <summary>
    ''' Draws a vertical bar at x = Xo from Y1 down to Y2, bending with radius 25 into a horizontal
    ''' foot of length thep_chan_Cot_MD(). The foot turns left when is_Left is True and right
    ''' otherwise, and the bar goes on layer LA_TC(). The bar stores a "TH.6" record with L1 the
    ''' foot, L2 = |Y1 - Y2| and DAI = L1 + L2. Y1 is expected above Y2 + 25. Example: Y1 = 1100, Y2
    ''' = -800 and a 300 foot give L2 = 1900 and DAI = 2200. Exceptions are swallowed.
    ''' </summary>
    Public Shared Sub AddLBarY_TuyenTinh(ByVal Xo As Double, Y1 As Double, Y2 As Double, is_Left As Boolean,
                          ByVal TENCK As String,
                         ByVal SLCK As Double,
                         ByVal SH As String,
                         ByVal DK As Double,
                         ByVal SL As Double,
                         Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim L1 As Double = CDbl(thep_chan_Cot_MD())
            Dim R As Double = 25
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document _
                = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                db.TransactionManager.StartTransaction()
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                    tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = _
                    tr.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                                 Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                Dim c = New Polyline()
                c.SetDatabaseDefaults()
                If is_Left = True Then
                    c.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                    c.AddVertexAt(1, New Point2d(Xo, Y2 + R), 0, 0, 0)
                    c.AddVertexAt(2, New Point2d(Xo - R, Y2), 0, 0, 0)
                    c.AddVertexAt(3, New Point2d(Xo - L1, Y2), 0, 0, 0)
                    ' Going down and then left is a clockwise turn, so the quarter-arc bulge is
                    ' negative; the right-hand foot turns counter-clockwise and uses the positive
                    ' value.
                    c.SetBulgeAt(1, -0.41421356237309515)
                Else
                    c.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                    c.AddVertexAt(1, New Point2d(Xo, Y2 + R), 0, 0, 0)
                    c.AddVertexAt(2, New Point2d(Xo + R, Y2), 0, 0, 0)
                    c.AddVertexAt(3, New Point2d(Xo + L1, Y2), 0, 0, 0)
                    c.SetBulgeAt(1, 0.41421356237309515)
                End If

                c.Layer = LA_TC()
                c.Closed = False

                Dim h_ct = Math.Abs(Y1 - Y2)
                Dim st As New Tao_Thep.SteelInfor With {
                    .Block = "TH.6",
                    .L1 = L1,
                    .L2 = h_ct,
                    .DAI = (L1 + h_ct).ToString("0"),
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                If st.IsNN Then
                    st.SaveTo(c)
                End If

                If xmb.IsNN Then

                    Call Xdatas.AddXdata(c, xmb, "")
                End If
                btr.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)

                TaoGhiChu_TuyenTinh(st, c, tr, btr)

                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a closed rectangular tie with rounded corners between (x1, y1) and (x3, y3), inset by
    ''' Lopbv and shifted by (x0, y0), on layer LA_TD(). The path runs clockwise from a hook near
    ''' the top-right corner, goes once round, passes that corner a second time and ends in a second
    ''' hook, so the two ends overlap. It stores a "TH.14" record and labels the tie beneath itself
    ''' with TaoGhiChu_Dai_Ngang. Exceptions are swallowed.
    ''' </summary>
    Public Shared Sub AddTH14_TuyenTinh(ByVal x0 As Double,
                        ByVal y0 As Double,
                        ByVal x1 As Double,
                        ByVal y1 As Double,
                          ByVal x3 As Double,
                         ByVal y3 As Double,
                                 ByVal Lopbv As Double,
                             ByVal TENCK As String,
                         ByVal SLCK As Double,
                         ByVal SH As String,
                             ByVal DK As Double,
                         ByVal SL As Double,
                                 Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document _
                = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                db.TransactionManager.StartTransaction()
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                    tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = _
                    tr.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                                 Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim c_ngang As Double
                ' Hook allowance by diameter: 6 gives 50, 8 gives 60, 10 gives 80 and anything
                ' else 100; it enters the scheduled length twice.
                If DK = 6 Then
                    c_ngang = 50
                ElseIf DK = 8 Then
                    c_ngang = 60
                ElseIf DK = 10 Then
                    c_ngang = 80
                Else
                    c_ngang = 100
                End If

                Dim x1_tru, y1_tru, x1_cong, y1_cong, x2_tru, y2_tru,
                    x2_cong, y2_cong, x3_tru, y3_tru, x3_cong, y3_cong, x4_tru, y4_tru, x4_cong, y4_cong As Double
                Dim x_tru, y_tru As Double

                Dim R As Double = 20
                ' Corner points are taken R = 20 back from each inset corner, and a quarter arc
                ' joins each pair around a corner.
                x1_tru = x3 - Lopbv - R
                y1_tru = y3 - Lopbv
                x2_tru = x3 - Lopbv
                y2_tru = y3 - Lopbv - R
                x2_cong = x2_tru
                y2_cong = y1 + Lopbv + R
                x3_tru = x1_tru
                y3_tru = y1 + Lopbv
                x3_cong = x1 + Lopbv + R
                y3_cong = y1 + Lopbv
                x4_tru = x1 + Lopbv
                y4_tru = y1 + Lopbv + R
                x4_cong = x4_tru
                y4_cong = y3 - Lopbv - R
                x1_cong = x3_cong
                y1_cong = y3 - Lopbv
                ' Polyline
                x_tru = x1_tru - R
                y_tru = y1_tru - R
                Dim x_cong, y_cong As Double
                x_cong = x2_tru - R
                y_cong = y2_tru - R

                '_______________________________________________
                Dim c = New Polyline()
                ' Example: x1 = y1 = 0, x3 = 400, y3 = 300 and Lopbv = 0 give vertices (360, 280),
                ' (380, 300), (400, 280), (400, 20), (380, 0), (20, 0), (0, 20), (0, 280), (20,
                ' 300), (380, 300), (400, 280), (380, 260).
                c.SetDatabaseDefaults()
                'Bán kính bo tròn r
                c.AddVertexAt(0, New Point2d(x_tru + x0, y_tru + y0), 0, 0, 0)
                c.AddVertexAt(1, New Point2d(x1_tru + x0, y1_tru + y0), 0, 0, 0)
                c.AddVertexAt(2, New Point2d(x2_tru + x0, y2_tru + y0), 0, 0, 0)
                c.AddVertexAt(3, New Point2d(x2_cong + x0, y2_cong + y0), 0, 0, 0)
                c.AddVertexAt(4, New Point2d(x3_tru + x0, y3_tru + y0), 0, 0, 0)
                c.AddVertexAt(5, New Point2d(x3_cong + x0, y3_cong + y0), 0, 0, 0)
                c.AddVertexAt(6, New Point2d(x4_tru + x0, y4_tru + y0), 0, 0, 0)
                c.AddVertexAt(7, New Point2d(x4_cong + x0, y4_cong + y0), 0, 0, 0)
                c.AddVertexAt(8, New Point2d(x1_cong + x0, y1_cong + y0), 0, 0, 0)
                c.AddVertexAt(9, New Point2d(x1_tru + x0, y1_tru + y0), 0, 0, 0)
                c.AddVertexAt(10, New Point2d(x2_tru + x0, y2_tru + y0), 0, 0, 0)
                c.AddVertexAt(11, New Point2d(x_cong + x0, y_cong + y0), 0, 0, 0)

                ' R cancels, leaving -1.4142 / 3.4142, about -tan(22.5 degrees). This gives a
                ' clockwise quarter arc at each of the five bend starts: vertices 1, 3, 5, 7 and
                ' 9.
                c.SetBulgeAt(3, -(R / 3.4142) / (R / 1.4142))
                c.SetBulgeAt(5, -(R / 3.4142) / (R / 1.4142))
                c.SetBulgeAt(7, -(R / 3.4142) / (R / 1.4142))
                c.SetBulgeAt(9, -(R / 3.4142) / (R / 1.4142))
                c.SetBulgeAt(1, -(R / 3.4142) / (R / 1.4142))

                For i = 0 To 11
                    c.SetStartWidthAt(i, 0)
                    c.SetEndWidthAt(i, 0)
                Next
                c.Layer = LA_TD()
                c.Closed = False

                Dim h_ct, l_ct As Double
                ' Scheduled sizes use the full outer dimensions, not the Lopbv inset: x3 - x1 =
                ' 400, y3 - y1 = 300 and DK 8 give DAI = (300 + 400 + 60) * 2 = 1520.
                h_ct = Math.Round(Math.Abs(y3 - y1), 0)
                l_ct = Math.Round(Math.Abs(x3 - x1), 0)
                Dim st As New Tao_Thep.SteelInfor With {
                    .Block = "TH.14",
                    .L1 = h_ct,
                    .L2 = l_ct,
                    .M = c_ngang,
                    .DAI = ((h_ct + l_ct + c_ngang) * 2).ToString("0"),
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                If st.IsNN Then
                    st.SaveTo(c)
                End If
                If xmb.IsNN Then
                    Call Xdatas.AddXdata(c, xmb, "")
                End If
                btr.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)

                TaoGhiChu_Dai_Ngang(st, c, tr, btr, x0, y0, x1, y1)

                tr.Commit()

            End Using

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Labels a tie horizontally beneath its extents. The mark circle has a radius of one text
    ''' height and is centred 3 text heights left of the extents' middle and 1.5 below their bottom;
    ''' the mark text goes inside it and the quantity text to its right. Unlike TaoGhiChu_TuyenTinh,
    ''' it has no length or data check and always draws. It writes into the caller's transaction and
    ''' does not commit.
    ''' </summary>
    Private Shared Sub TaoGhiChu_Dai_Ngang(st As Tao_Thep.SteelInfor, cv As Curve, tr As Transaction, btr As BlockTableRecord, x0 As Double,
                        y0 As Double,
                                x1 As Double,
                                y1 As Double)
        Dim cc As Double = CDbl(caochu_MD())
        Khoi_Tao_Dim_Style_Htext(CInt(cc))

        '----- XÁC ĐỊNH ĐỊA ĐIỂM ĐÁNH CHỮ ---------
        Dim ext = cv.GeometricExtents
        Dim centerX As Double = (ext.MinPoint.X + ext.MaxPoint.X) / 2
        Dim bottomY As Double = ext.MinPoint.Y - cc * 1.5
        Dim ptCircle As New Point3d(centerX - cc * 3, bottomY, 0)

        '----- VẼ ĐƯỜNG TRÒN TÊN CẤU KIỆN ----------
        Dim circle As New Circle(ptCircle, Vector3d.ZAxis, cc)
        SetLayer(circle, LA_KHAC)
        AddXdata(circle, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
        circle.ToDatabase(tr, btr)

        '------ VẾT CHỮ TÊN CẤU KIỆN --------
        Dim txt As New DBText
        txt.Height = cc
        txt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
        SetTextStyle(txt, "STEXT")
        SetLayer(txt, LA_TEXT)
        txt.VerticalMode = TextVerticalMode.TextVerticalMid
        txt.HorizontalMode = TextHorizontalMode.TextCenter
        txt.Position = ptCircle
        txt.AlignmentPoint = ptCircle
        txt.Rotation = 0
        txt.WidthFactor = 0.7
        txt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
        AddXdata(txt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
        txt.ToDatabase(tr, btr)

        '------ VẾT CHỮ SL1 & DK -------
        Dim txt1 As New DBText
        txt1.Height = cc
        txt1.TextString = st.SL1 & "%%c" & st.DK &
                          If(String.IsNullOrEmpty(st.A), "", "a" & st.A) &
                           "-L=" & Mat_Bang_Dam.Maths.CDouble(st.DAI, 0).ToString("0")
        SetTextStyle(txt1, "STEXT")
        SetLayer(txt1, LA_TEXT)
        txt1.VerticalMode = TextVerticalMode.TextVerticalMid
        ' Left-justified, so the text grows rightward from its start point.
        txt1.HorizontalMode = TextHorizontalMode.TextLeft

        ' The text starts 1.3 text heights right of the circle centre, 0.3 text heights clear of
        ' the circle's edge, level with the circle centre.
        Dim pt1 As New Point3d(ptCircle.X + cc * 1.3, bottomY, 0)
        txt1.Position = pt1
        txt1.AlignmentPoint = pt1
        txt1.Rotation = 0
        txt1.WidthFactor = 0.7
        ' Same colour rule as the bar labels: a DK below 2 shows in colour 1.
        txt1.ColorIndex = If(CDbl(st.DK) < 2, 1, 256)
        AddXdata(txt1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
        txt1.ToDatabase(tr, btr)
    End Sub

End Class
