' Builds AutoCAD 3D solids from the rotated dimensions and tagged curves passed in by ObjectId.
' Each valid dimension becomes a MongBang whose cross-section, made by GetSection from the heights
' typed in the form, is swept along its axis by NewSolid3d into an upper solid and a lower seat
' solid. Draw then cuts the shared block out of pairs of members that meet, clips the solids to
' the outline solids built from the tagged traces, and has TrimByXY remove overlaps between
' members, returning them as separate pieces. All database writes happen inside the one
' transaction that Draw opens, and when drawing is requested every entity created after the
' starting last entity is lifted by Hdm + Hd.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
''' <summary>
''' phần code lấy khối 3D theo b h1
''' </summary>
Module create3D
    ''' <summary>
    ''' draw the solid to database
    ''' </summary>
    ''' <param name="ids">list ids</param>
    Public Sub Draw(ids As List(Of ObjectId), draw As Boolean)
        ' These lists and dictionaries only receive the full Draw's results, and the caller gets
        ' none of them back, so this overload matters only for the entities it writes to the
        ' drawing.
        Dim soggd As New List(Of Solid3d)
        Dim intersections_top As New List(Of Solid3d)
        Dim s3ds As New Dictionary(Of Solid3d, MongBang)
        Dim s3ss As New Dictionary(Of Solid3d, MongBang)
        '_____
        create3D.Draw(ids, draw, s3ds, soggd, s3ss, intersections_top)
    End Sub
    ''' <summary>
    ''' draw the solid to database
    ''' </summary>
    ''' <param name="ids">list ids</param>
    Public Function Draw(ids As List(Of ObjectId), drawsolid As Boolean, ByRef s3ds As Dictionary(Of Solid3d, MongBang),
                         ByRef intersections_top As List(Of Solid3d),
                         ByRef s3ss As Dictionary(Of Solid3d, MongBang),
                         ByRef intersections_bot As List(Of Solid3d)) As List(Of Solid3d)
        '_____
        Dim soggd As New List(Of Solid3d)
        '_______________
        Dim doc = Curs.Document
        Dim db As Database = doc.Database
        ' The entity that is last before anything is created; the move step at the end compares
        ' handle values against it to pick out only the entities this call appended.
        Dim eLast = Autodesk.AutoCAD.Internal.Utils.EntLast
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' The current space is opened for write because NewSolid3d and ToDatabase append
            ' solids to it.
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            ' Hd is the full depth and H1, H2 the two lower bands. GetSection gives the upper part
            ' a depth of Hd - H1 - H2, a sloped band of H1 and a straight band of H2 at the
            ' bottom.
            Dim Hd As Double = CDouble(MyCommands._TaoMBWPF.tbHd.Text, 0)
            Dim H1 As Double = CDouble(MyCommands._TaoMBWPF.tbH1.Text, 0)
            Dim H2 As Double = CDouble(MyCommands._TaoMBWPF.tbH2.Text, 0)
            Dim Hdm As Double = CDouble(MyCommands._TaoMBWPF.tbHdm.Text, 0)
            '_________________
            Dim dm_traces As New List(Of Curve)
            Dim dm_traces1 As New List(Of Curve)
            Dim dimslist As New List(Of RotatedDimension)
            Dim mbs As New List(Of MongBang)
            '______________________Get MongBang
            For Each id In ids
                ' Entities without bounds are skipped before any cast, so later steps can rely on
                ' geometry being present.
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite)
                If ent Is Nothing OrElse ent.Bounds Is Nothing Then Continue For
                '_______
                Dim dim1 = TryCast(ent, RotatedDimension)
                If dim1 IsNot Nothing Then
                    ' Dimensions measuring less than 1 are ignored before a MongBang is read from
                    ' them.
                    If dim1?.Measurement < 1 Then Continue For
                    Dim mb = MongBang.ReadFrom(dim1)
                    ' A member is kept only with positive B and W and an axis longer than 10;
                    ' dimslist stays index-aligned with mbs.
                    If mb.B > 0 AndAlso mb.W > 0 AndAlso mb.Curve.Length > 10 Then
                        mbs.Add(mb)
                        dimslist.Add(dim1)
                    End If
                Else
                    Dim line = TryCast(ent, Curve)
                    If line IsNot Nothing Then
                        ' Curves are sorted by the xdata application they carry: the first name
                        ' feeds the top outline, the second the bottom outline, and a curve
                        ' carrying both goes into both lists.
                        If ent.GetXDataForApplication("MIVELIA.MBD.FOU.MIA") IsNot Nothing Then dm_traces.Add(line)
                        If ent.GetXDataForApplication("MIVELIA.MBD.FOU.MIA1") IsNot Nothing Then dm_traces1.Add(line)
                    End If
                End If
            Next
            '________________________Create top solid edginggd
            Dim bdg1 = Point3d.Origin
            Dim bdg2 = Point3d.Origin
            ' Outline solids for the top (True) and the bottom (False) trace sets, used later to
            ' clip the member solids; bdg1 and bdg2 are the points printed just below.
            Dim s3ggd = createGM3D.TryGetOutside(dm_traces, bdg1, Hd, H1, H2, True)
            Dim s3ggd1 = createGM3D.TryGetOutside(dm_traces1, bdg2, Hd, H1, H2, False)
            '_______Draw Centroid
            Dim plntop As New List(Of Plane)
            Dim plnbot As New List(Of Plane)
            EDs.Princ($"pt/pt1={EDs.ToXY(bdg1, bdg2)}")
            ' Uses the colour chosen in the Tao3DWPF window when the instance and its colour
            ' exist, otherwise colour index 93.
            Dim colr As Integer = If(Tao3DWPF.Instance?.Mau3D_MB?.ColorIndex, 93)
            '_______Draw Hd>H1+H2
            For Each mb In mbs
                ' An upper solid exists only when Hd - H1 - H2 is positive; otherwise its
                ' rectangle would have zero or negative height.
                If Hd > H1 + H2 Then
                    Dim ln = New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
                    Dim reg As Region = GetSection(mb, Hd, H1, H2, True)
                    If reg IsNot Nothing Then
                        Dim s3d = create3D.NewSolid3d(ln, mb, reg, tr, btr, colr)
                        If s3d IsNot Nothing Then s3ds.Add(s3d, mb)
                    End If
                End If
                '__________add solid bt seat
                If H1 > 0 AndAlso H2 > 0 Then
                    Dim ln = New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
                    Dim reg As Region = GetSection(mb, Hd, H1, H2, False)
                    If reg IsNot Nothing Then
                        Dim s3d = create3D.NewSolid3d(ln, mb, reg, tr, btr, colr)
                        If s3d IsNot Nothing Then
                            s3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -(Hd - H1 - H2))))
                            s3ss.Add(s3d, mb)
                        End If
                    End If
                End If
            Next
            '________draw top solid
            Dim soggdIpts = New List(Of Point3d)
            ' Joint pass for upper solids. Each member's two extension-line points are taken as
            ' candidate joints, and only members that got an upper solid take part.
            For Each mb In mbs
                If Not s3ds.ContainsValue(mb) Then Continue For
                Dim s1 = s3ds.FirstOrDefault(Function(x) x.Value Is mb).Key
                '______________Intersection
                Dim ipts As New List(Of Point3d) From {mb.RD.XLine1Point, mb.RD.XLine2Point}
                For Each ipt In ipts
                    ' Counts the other members whose axis reaches ipt within their own B. A count
                    ' of exactly 1 means a joint of two members, so free ends and joints of three
                    ' or more are skipped.
                    Dim nn = mbs.Where(Function(x) x IsNot mb AndAlso Curves.IsConnectedTo(x.Curve, ipt, x.B)).Count
                    '___________Continue if 3 meet
                    If nn = 1 Then
                        Dim mb2 = mbs.FirstOrDefault(
                            Function(x) x IsNot mb AndAlso Curves.IsConnectedTo(x.Curve, ipt, x.B))
                        ' The partner member later meets the same point, so any point already
                        ' handled within B of this one is skipped to keep each joint from being
                        ' cut twice.
                        If soggdIpts.Any(Function(x) x.Dist2d(ipt) < mb.B) Then Continue For
                        soggdIpts.Add(ipt)
                        '_______________
                        If Not DrawGridsFromEtabs.IsCodirectionalTo(mb2.Curve, mb.Curve, 0.1) AndAlso s3ds.ContainsValue(mb2) Then
                            Dim s2 = s3ds.FirstOrDefault(Function(x) x.Value Is mb2).Key
                            '___________Near
                            Dim p31 = Coords.Near(ipt, mb.Curve.StartPoint, mb.Curve.EndPoint)
                            Dim p32 = Coords.Far(p31, mb.Curve.StartPoint, mb.Curve.EndPoint)
                            Dim ln1 = New Line(p31.Polar(p32, -2 * mb.B), p31)
                            Dim reg1 As Region = GetSection(mb, Hd, H1, H2, True, ln1)
                            If reg1 IsNot Nothing Then
                                '__________
                                Dim s3d1 = create3D.NewSolid3d(ln1, mb, reg1, tr, btr, colr)
                                If s3d1 IsNot Nothing Then
                                    '__________
                                    p31 = Coords.Near(ipt, mb2.Curve.StartPoint, mb2.Curve.EndPoint)
                                    p32 = Coords.Far(p31, mb2.Curve.StartPoint, mb2.Curve.EndPoint)
                                    Dim ln2 = New Line(p31.Polar(p32, -2 * mb2.B), p31)
                                    Dim reg2 = GetSection(mb2, Hd, H1, H2, True, ln2)
                                    Dim s3d2 As Solid3d
                                    If reg2 IsNot Nothing Then
                                        ' The partner's section is swept along its own stub ln2,
                                        ' with the same colour and tags taken from mb.
                                        s3d2 = create3D.NewSolid3d(ln2, mb, reg2, tr, btr, colr)
                                    Else
                                        ' NewSolid3d moves the region it receives in place, so
                                        ' reg1 is cloned rather than reused when the partner's
                                        ' section cannot be built.
                                        s3d2 = create3D.NewSolid3d(ln2, mb, reg1.Clone, tr, btr, colr)
                                    End If
                                    If s3d2 IsNot Nothing Then
                                        '__________________
                                        Dim s4 = s1.Clone
                                        ' s4 is the member extended by its stub and s3 the partner
                                        ' extended by its stub. Their intersection s5 is the block
                                        ' both would fill at the corner.
                                        s4.BooleanOperation(BooleanOperationType.BoolUnite, s3d1)
                                        '_________________
                                        Dim s3 = s2.Clone
                                        s3.BooleanOperation(BooleanOperationType.BoolUnite, s3d2)
                                        '_____________Intersect s4 and s3
                                        Dim s5 = s4.Clone
                                        ' BooleanOperation uses up its operand solid, so clones
                                        ' are passed wherever a solid must survive for later use.
                                        s5.BooleanOperation(BooleanOperationType.BoolIntersect, s3.Clone)
                                        s5.ColorIndex = colr
                                        '_______________
                                        intersections_top.Add(s5)
                                        '_______
                                        s1.BooleanOperation(BooleanOperationType.BoolSubtract, s5.Clone)
                                        s2.BooleanOperation(BooleanOperationType.BoolSubtract, s5.Clone)
                                        '_______________
                                    End If
                                End If
                            End If
                            '_________________
                        End If
                    End If
                Next
            Next
            '___________________________draw bot solid
            soggdIpts = New List(Of Point3d)
            ' Same joint pass for the seat solids. Here the stubs are twice W long and lowered by
            ' Hd - H1 - H2 to match the lowered seats.
            For Each mb In mbs
                If Not s3ss.ContainsValue(mb) Then Continue For
                Dim s1 = s3ss.FirstOrDefault(Function(x) x.Value Is mb).Key
                '______________Intersection
                Dim ipts As New List(Of Point3d) From {mb.RD.XLine1Point, mb.RD.XLine2Point}
                For Each ipt In ipts
                    Dim nn = mbs.Where(Function(x) x IsNot mb AndAlso Curves.IsConnectedTo(x.Curve, ipt, x.B)).Count
                    '___________Continue if 3 meet
                    If nn = 1 Then
                        Dim mb2 = mbs.FirstOrDefault(
                            Function(x) x IsNot mb AndAlso Curves.IsConnectedTo(x.Curve, ipt, x.B))
                        If soggdIpts.Any(Function(x) x.Dist2d(ipt) < mb.B) Then Continue For
                        soggdIpts.Add(ipt)
                        '_______________
                        If Not DrawGridsFromEtabs.IsCodirectionalTo(mb2.Curve, mb.Curve, 0.1) AndAlso s3ss.ContainsValue(mb2) Then
                            Dim s2 = s3ss.FirstOrDefault(Function(x) x.Value Is mb2).Key
                            '____________________
                            Dim p31 = Coords.Near(ipt, mb.Curve.StartPoint, mb.Curve.EndPoint)
                            Dim p32 = Coords.Far(p31, mb.Curve.StartPoint, mb.Curve.EndPoint)
                            Dim ln1 = New Line(p31.Polar(p32, -2 * mb.W), p31)
                            ln1.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -(Hd - H1 - H2))))
                            ' When the joint lies at the member's end point, the stub is turned
                            ' 180° about its midpoint, which swaps its ends. GetSection takes the
                            ' section normal from the line's direction, so this keeps the uneven
                            ' hexagon (DWx against W - DWx) on the same side as the member's own
                            ' seat.
                            If p31.Dist2d(mb.Curve.StartPoint) > p31.Dist2d(mb.Curve.EndPoint) Then
                                ln1.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, ln1.MidPoint))
                            End If
                            Dim reg1 As Region = GetSection(mb, Hd, H1, H2, False, ln1)
                            If reg1 IsNot Nothing Then
                                '__________
                                Dim s3d1 = create3D.NewSolid3d(ln1, mb, reg1, tr, btr, colr)
                                If s3d1 IsNot Nothing Then
                                    '__________A cham duong thang doi xung
                                    p31 = Coords.Near(ipt, mb2.Curve.StartPoint, mb2.Curve.EndPoint)
                                    p32 = Coords.Far(p31, mb2.Curve.StartPoint, mb2.Curve.EndPoint)
                                    ' The partner's stub is built the same way from mb2's ends and
                                    ' its W, lowered by Hd - H1 - H2 and reversed on the same
                                    ' rule, before its own seat section is made.
                                    Dim ln2 = New Line(p31.Polar(p32, -2 * mb2.W), p31)
                                    ln2.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -(Hd - H1 - H2))))
                                    If p31.Dist2d(mb2.Curve.StartPoint) > p31.Dist2d(mb2.Curve.EndPoint) Then
                                        ln2.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, ln2.MidPoint))
                                    End If
                                    Dim reg2 = GetSection(mb2, Hd, H1, H2, False, ln2)
                                    Dim s3d2 As Solid3d
                                    If reg2 IsNot Nothing Then
                                        s3d2 = create3D.NewSolid3d(ln2, mb, reg2, tr, btr, colr)
                                    Else
                                        s3d2 = create3D.NewSolid3d(ln2, mb, reg1.Clone, tr, btr, colr)
                                    End If
                                    ' When the partner's stub solid exists, the member and partner
                                    ' seats are each joined to their stubs, intersected and cut
                                    ' exactly as in the top pass, and the shared block goes to
                                    ' intersections_bot.
                                    If s3d2 IsNot Nothing Then
                                        '__________________
                                        Dim s4 = s1.Clone
                                        s4.BooleanOperation(BooleanOperationType.BoolUnite, s3d1)
                                        '_________________
                                        Dim s3 = s2.Clone
                                        s3.BooleanOperation(BooleanOperationType.BoolUnite, s3d2)
                                        '_____________Intersect s4 and s3
                                        Dim s5 = s4.Clone
                                        s5.BooleanOperation(BooleanOperationType.BoolIntersect, s3.Clone)
                                        s5.ColorIndex = colr
                                        '_______________
                                        intersections_bot.Add(s5)
                                        '_______
                                        s1.BooleanOperation(BooleanOperationType.BoolSubtract, s5.Clone)
                                        s2.BooleanOperation(BooleanOperationType.BoolSubtract, s5.Clone)
                                        '_______________
                                    End If
                                End If
                            End If
                            '_________________
                        End If
                    End If
                Next
            Next
            '________________Intersects union of s3ggd
            Dim soggdUnion As Solid3d = Nothing
            ' Each upper solid is clipped to the top outline solid, but only when that outline has
            ' a volume above 1; each call gets its own clone.
            If s3ggd IsNot Nothing AndAlso s3ggd.MassProperties.Volume > 1 Then
                For Each kvp In s3ds
                    kvp.Key.BooleanOperation(BooleanOperationType.BoolIntersect, s3ggd.Clone)
                Next
            End If
            '__________
            intersections_top.AddRange(TrimByXY(s3ds, soggdUnion))
            soggdUnion = Nothing
            ' Seat solids are clipped to the bottom outline solid on the same volume rule.
            If s3ggd1 IsNot Nothing AndAlso s3ggd1.MassProperties.Volume > 1 Then
                For Each kvp In s3ss
                    kvp.Key.BooleanOperation(BooleanOperationType.BoolIntersect, s3ggd1.Clone)
                Next
            End If
            '__________
            intersections_bot.AddRange(TrimByXY(s3ss, soggdUnion))
            '_________
            If drawsolid Then intersections_top.ToDatabase(tr, btr)
            If drawsolid Then intersections_bot.ToDatabase(tr, btr)
            '_________move
            If drawsolid Then
                ' New solids end with their top face at the dimension's elevation, and all of them
                ' are raised by Hdm + Hd. Example: Hdm=-1000 and Hd=1000 give dz=0, so nothing
                ' moves.
                Dim dz As Double = Hdm + Hd
                If Not Maths.Eq(dz, 0) Then
                    For Each id In btr
                        ' Relies on handle values increasing, so only entities appended after
                        ' eLast are moved. The fourth GetObject argument opens them even on locked
                        ' layers.
                        If Not id.Handle.Value > eLast.Handle.Value Then Continue For
                        Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, False, True)
                        If ent.IsNN AndAlso ent.Bounds IsNot Nothing Then
                            ent.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, dz)))
                        End If
                    Next
                End If
                '_______
                tr.Commit()
            Else
                ' Without drawing, the transaction is disposed uncommitted, which undoes every
                ' append made above.
                tr.Dispose()
            End If
        End Using
        Return soggd
    End Function
    ''' <summary>
    ''' sub method of Draw
    ''' </summary>
    Public Function TrimByXY(s3ds As Dictionary(Of Solid3d, MongBang), ByRef intersectAll As Solid3d) As List(Of Solid3d)
        ' Overlaps between members are found in two passes. First, members whose end X values
        ' agree within 10 are tested against all other members. Then the remaining slanted members
        ' are tested against those whose end Y values agree within 1. Example: P01=(0,0),
        ' P02=(5,3000) differ by 5 in X, so that member falls in the first group.
        Dim soggds As New List(Of Solid3d)
        '______________
        Dim s3dsx = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.X, x.Value.P02.X, 10)).ToList
        Dim s3dsx1 = s3ds.Except(s3dsx).ToList
        Dim ipts As New List(Of Point3d)
        '______________
        For Each kvp1 In s3dsx
            ' Only candidates with an end within 10 of this member's ends in plan are intersected,
            ' which limits the boolean work to members that touch.
            Dim kvps1 = s3dsx1.Where(Function(x) x.Value.P01.Dist2d(kvp1.Value.P01) < 10 OrElse
                                                 x.Value.P02.Dist2d(kvp1.Value.P01) < 10 OrElse
                                                 x.Value.P01.Dist2d(kvp1.Value.P02) < 10 OrElse
                                                 x.Value.P02.Dist2d(kvp1.Value.P02) < 10)
            ipts.Add(kvp1.Value.P01) : ipts.Add(kvp1.Value.P02)
            '______________
            For Each kvp2 In kvps1
                Dim s3d = kvp1.Key.Clone
                s3d.BooleanOperation(BooleanOperationType.BoolIntersect, kvp2.Key.Clone)
                ' Overlaps of volume 1 or less are ignored. The rest are gathered into
                ' intersectAll: the first becomes it, and later ones are united into it as clones.
                If s3d.MassProperties.Volume > 1 Then
                    s3d.ColorIndex = If(Tao3DWPF.Instance?.Mau3D_MB?.ColorIndex, 93)
                    '___________Union
                    If intersectAll Is Nothing Then intersectAll = s3d Else intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s3d.Clone)
                End If
            Next
        Next
        '________________Y direct
        Dim s3dsy = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.Y, x.Value.P02.Y, 1)).ToList
        ' s3dsx now holds members in neither the X nor the Y group, and s3dsx1 the Y group, for
        ' the second pass.
        s3dsx = s3dsx1.Except(s3dsy).ToList
        s3dsx1 = s3dsy
        '______________
        For Each kvp1 In s3dsx
            Dim kvps1 = s3dsx1.Where(Function(x) x.Value.P01.Dist2d(kvp1.Value.P01) < 10 OrElse
                                                 x.Value.P02.Dist2d(kvp1.Value.P01) < 10 OrElse
                                                 x.Value.P01.Dist2d(kvp1.Value.P02) < 10 OrElse
                                                 x.Value.P02.Dist2d(kvp1.Value.P02) < 10)
            ipts.Add(kvp1.Value.P01) : ipts.Add(kvp1.Value.P02)
            '______________
            For Each kvp2 In kvps1
                Dim s3d = kvp1.Key.Clone
                s3d.BooleanOperation(BooleanOperationType.BoolIntersect, kvp2.Key.Clone)
                If s3d.MassProperties.Volume > 1 Then
                    s3d.ColorIndex = If(Tao3DWPF.Instance?.Mau3D_MB?.ColorIndex, 93)
                    '___________Union
                    If intersectAll Is Nothing Then intersectAll = s3d Else intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s3d.Clone)
                End If
            Next
        Next
        '_______________Subtract intersection from mongbang solid3d
        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            For Each kvp In s3ds
                kvp.Key.BooleanOperation(BooleanOperationType.BoolSubtract, intersectAll.Clone)
                kvp.Key.CleanBody()
            Next
        End If
        '___________
        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            intersectAll.CleanBody()
            ' The union is split into its separate bodies, each tagged with the solid xdata and no
            ' owner id. The list holds those bodies and then the union itself.
            Dim soggds0 = intersectAll.SeparateBody
            For Each soggd In soggds0
                soggd.CleanBody()
                soggd.AddXdata("MIVELIA.PRC.3DSOLID", ObjectId.Null)
                soggds.Add(soggd)
            Next
            soggds.Add(intersectAll)
        End If
        '___________
        Return soggds
    End Function
    ''' <summary>
    ''' tìm vector vuông góc với đường thẳng cv tại điểm point ngoài cùng của cv
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPerpencularVectorAtPoint(cv As Curve, centroid As Point3d, Optional tooutside As Boolean = True) As Plane
        ' Returns a plane through the curve's midpoint whose normal is horizontal and
        ' perpendicular to the chord, pointing away from centroid. Example: chord (0,0)-(10,0)
        ' with centroid (5,-5) gives normal (0,1), because (5,1) is farther from the centroid than
        ' (5,-1).
        Dim point = Curves.MidPoint(cv)
        Dim vec1 As Vector3d
        Dim sPoint = cv.StartPoint
        Dim vec = sPoint.GetVectorTo(cv.EndPoint)
        vec = vec.RotateBy(Math.PI / 2, Vector3d.ZAxis)
        vec1 = vec.GetNormal
        '_________________Get Outside
        If centroid.Dist2d(point + vec1) > centroid.Dist2d(point - vec1) Then
            Return New Plane(point, vec1)
        Else
            Return New Plane(point, -vec1)
        End If
    End Function
    ''' <summary>
    ''' tìm solid outside
    ''' </summary>
    ''' <returns></returns>
    Public Function TryGetOutsideM(
            traces As List(Of Curve),
            ByRef pt As Point3d, Hd As Double, H1 As Double, H2 As Double, top As Boolean, Hdm As Double) As Solid3d
        ' Any exception inside is swallowed, and the function then returns Nothing.
        Try
            Dim reg As Region = Nothing
            Dim regs = Region.CreateFromCurves(traces.ToCollection).ToList.ToList(Of Region)(Nothing)
            ' Only when the traces form at least one region is the largest one used. Otherwise,
            ' or on any error, the result is Nothing.
            If regs.Count > 0 Then
                regs = regs.OrderBy(Function(x) x.Area).ToList
                ' Regions are sorted by area, so the largest one becomes the outline.
                reg = regs.LastOrDefault
                '______
                Dim ents As DBObjectCollection = Curves.TryCombine(Curves.Explode(reg), False)
                If ents.Count = 0 Then Return Nothing
                '_________________Lan can dau tien xac dinh diem 01 hay o ben phai
                pt = Centroid(reg)
                If ents.Count > 0 Then
                    Dim ed0 = TryCast(ents(0), Curve)
                    Dim pte = Curves.Coordinates(ed0)
                    ' Rejects the outline when any trace has its start, end or midpoint more than
                    ' 1 away from the first joined boundary curve and outside its vertices, so
                    ' every trace must lie on or within that boundary.
                    If traces.Any(
                        Function(x)
                            Return (TimGiaoCat.MinDist(x.StartPoint, ed0, False) > 1 AndAlso Not Coords.Inside(x.StartPoint, pte)) OrElse
                                   (TimGiaoCat.MinDist(x.EndPoint, ed0, False) > 1 AndAlso Not Coords.Inside(x.EndPoint, pte)) OrElse
                                   (TimGiaoCat.MinDist(Curves.MidPoint(x), ed0, False) > 1 AndAlso Not Coords.Inside(Curves.MidPoint(x), pte))
                        End Function) Then Return Nothing
                    '_________________
                    Dim line = If(top,
                        New Line(pt, pt.Move(0, 0, -(Hd - H1 - H2))),
                        New Line(pt.Move(0, 0, -(Hd - H1 - H2)), pt.Move(0, 0, -Hd)))
                    Dim solid As New Solid3d
                    solid.CreateSweptSolid(reg, line, New SweepOptions())
                    '_______adjust position of vertical line
                    Dim regs0 = Curves.Explode(solid).OfType(Of Region).OrderBy(Function(x) Centroid3d(x).Z).ToList
                    Dim reg1 = regs0.LastOrDefault
                    Dim cen1 = Centroid3d(reg1)
                    solid.TransformBy(Matrix3d.Displacement(cen1.GetVectorTo(line.StartPoint)))
                    '_______________
                    Return solid
                End If
            End If
        Catch
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' draw get max solid to edit
    ''' </summary>
    ''' <param name="s3ds">list of solid</param>
    Public Sub GetMaxSolid(s0 As Solid3d, mb As MongBang, ByRef s3ds As Dictionary(Of Solid3d, MongBang),
                           tr As Transaction, btr As BlockTableRecord,
                           drawAll As Boolean)
        ' Logs the solid's centroid, volume and ObjectId before doing anything else.
        EDs.Princ(vbCrLf & "GetMaxSolid: draw All=" & drawAll &
                         " s0=" & EDs.ToXY(s0.MassProperties.Centroid) & " " & s0.MassProperties.Volume &
                         " ObjectId=" & s0.ObjectId.ToString)
        '_____________
        If drawAll Then s0.ToDatabase(tr, btr, 30) : Exit Sub
        '_________
        Dim ss As Solid3d() = s0.SeparateBody
        EDs.Princ("GetMaxSolid: ss=" & String.Join(", ", ss.Select(Function(x) x.MassProperties.Volume)))
        '___________
        If ss.Length > 1 Then
            ' When the solid has split into several bodies, only the one with the largest volume
            ' is appended. It replaces s0 in the dictionary under the same MongBang, and s0 is
            ' erased.
            Dim mss = ss.OrderBy(Function(x) -x.MassProperties.Volume).FirstOrDefault
            mss.ToDatabase(tr, btr)
            s3ds.Remove(s0)
            s3ds.Add(key:=mss, value:=mb)
            s0.Erase()
        Else
            s0.ToDatabase(tr, btr, 32)
        End If
    End Sub
    ''' <summary>
    ''' xác định một solid3d từ line và region
    ''' </summary>
    Public Function NewSolid3d(ln As Line, mb As MongBang,
                               rg As Region,
                               tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 93) As Solid3d
        If rg Is Nothing Then Return Nothing
        Try
            '_________
            rg.TransformBy(Matrix3d.Displacement(Center3d(rg).GetVectorTo(ln.StartPoint)))
            Dim s3d As New Solid3d
            s3d.CreateSweptSolid(rg, ln, New SweepOptions())
            ' The swept solid's centroid is moved onto the line's midpoint so the solid is centred
            ' along its path.
            s3d.TransformBy(Matrix3d.Displacement(s3d.MassProperties.Centroid.GetVectorTo(ln.MidPoint)))
            '__________to database
            If s3d IsNot Nothing Then
                s3d.SetLayer(LA_BT)
                ' The xdata records the MongBang's ObjectId and the path ends. The quantity record
                ' stores the path length and B, both scaled by 0.001.
                s3d.AddXdata("MIVELIA.PRC.3DSOLID",
                             mb.ObjectId,
                             ln.StartPoint, ln.EndPoint)
                '_______________
                SaveQtoXdata3D.WriteQto_MongBang(s3d, ln.Length * 0.001, mb.B * 0.001, 0, 0, 0, 0, 0, 0, 1)
                s3d.ColorIndex = If(Tao3DWPF.Instance?.Mau3D_MB?.ColorIndex, 93)
                '______________
                s3d.ToDatabase(tr, btr)
                ' After appending, the solid is moved again so the centroid of its highest face
                ' sits at the line's midpoint, leaving the top face at the line's elevation.
                Dim regs = Curves.Explode(s3d).OfType(Of Region).OrderBy(Function(x) create3D.Center3d(x).Z).ToList
                Dim reg = regs.LastOrDefault
                Dim cen = create3D.Centroid3d(reg)
                s3d.TransformBy(Matrix3d.Displacement(cen.GetVectorTo(ln.MidPoint)))
            End If
            Return s3d
        Catch
            ' On failure, the region and the line are appended for inspection and the function
            ' returns Nothing.
            rg.ToDatabase(tr, btr, 3) : ln.ToDatabase(tr, btr, 5)
        End Try
        '__________
        Return Nothing
    End Function
    ''' <summary>
    ''' sub method of TryGetOutside
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Center3d(reg As Region) As Point3d
        ' Gives the bounding-box centre, not the area centroid. Example: bounds
        ' (0,0,0)-(200,500,0) give (100,250,0). Reading Bounds.Value requires the region to have
        ' bounds.
        Dim cen As New Point3d(
            0.5 * (reg.Bounds.Value.MaxPoint.X + reg.Bounds.Value.MinPoint.X),
            0.5 * (reg.Bounds.Value.MaxPoint.Y + reg.Bounds.Value.MinPoint.Y),
            0.5 * (reg.Bounds.Value.MaxPoint.Z + reg.Bounds.Value.MinPoint.Z))
        Return cen
    End Function
    ''' <summary>
    ''' lấy form của mặt cắt b*h của mb
    ''' </summary>
    Public Function GetSection(mb As MongBang, Hd As Double, H1 As Double, H2 As Double, top As Boolean, Optional ln As Line = Nothing) As Region
        ' Sections are drawn in local coordinates with y pointing down from 0. The top section is
        ' a rectangle of width B from x=-(B - Dx) to Dx. The seat tapers from width B to width W
        ' over H1, then runs at width W for H2. Example: B=200, Dx=100, W=400, DWx=200, Hd=1000,
        ' H1=200, H2=300 give a top from 0 to -500 and a seat widening from 200 to 400 between
        ' -500 and -700, ending at -1000.
        Dim pts = If(
            Not top,
            New List(Of Point3d) From {
                 New Point3d(mb.Dx, -(Hd - H1 - H2), 0), New Point3d(mb.DWx, -(Hd - H2), 0), New Point3d(mb.DWx, -Hd, 0),
                New Point3d(-(mb.W - mb.DWx), -Hd, 0), New Point3d(-(mb.W - mb.DWx), -(Hd - H2), 0),
                New Point3d(-(mb.B - mb.Dx), -(Hd - H1 - H2), 0)
                },
            New List(Of Point3d) From {
                New Point3d(mb.Dx, 0, 0),
                New Point3d(mb.Dx, -(Hd - H1 - H2), 0),
                New Point3d(-(mb.B - mb.Dx), -(Hd - H1 - H2), 0),
                New Point3d(-(mb.B - mb.Dx), 0, 0)
                }
        )
        '________
        If ln Is Nothing Then ln = New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
        Dim pl = Curves.FromVertexs(pts.ToArray)
        pl.Closed = True
        ' The outline's normal is set to the direction from the line's end to its start, so the
        ' section stands perpendicular to the sweep path and mirrors when the line is reversed.
        pl.Normal = ln.EndPoint.GetVectorTo(ln.StartPoint).GetNormal
        Dim dbos = Region.CreateFromCurves(Curves.Explode(pl))
        ' Only the largest region built from the outline is returned; Nothing comes back when no
        ' region forms.
        Dim rg = dbos.OfType(Of Region).OrderBy(Function(x) -x.Area).FirstOrDefault
        Return rg
    End Function
    ''' <summary>
    ''' tìm tâm region 3d
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Centroid(rg As Region) As Point3d
        ' Extrudes the region by 1 to read a mass centroid and keeps only X and Y, so the result
        ' lies at Z=0 whatever the region's elevation; the temporary solid is disposed.
        Dim solid3d As New Solid3d : solid3d.Extrude(rg, 1, 0)
        Centroid = New Point3d(solid3d.MassProperties.Centroid.X, solid3d.MassProperties.Centroid.Y, 0)
        solid3d.Dispose()
    End Function
    ''' <summary>
    ''' <para>tìm tâm của region trong mặt phẳng của nó</para>
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Centroid3d(reg As Region) As Point3d
        Dim ents = Curves.Explode(reg)
        If ents.Count = 0 Then Return Point3d.Origin
        Dim ent As Curve = TryCast(ents(0), Curve)
        If ent Is Nothing Then Return Point3d.Origin
        ' The plane of the first boundary curve serves as the region's plane. AreaProperties gives
        ' the centroid in that plane's u,v axes, and EvaluatePoint maps it back to 3D. Origin is
        ' returned when no curve is found.
        Dim cs As CoordinateSystem3d = ent.GetPlane.GetCoordinateSystem
        Dim origin As Point3d = cs.Origin
        Dim uAxis As Vector3d = cs.Xaxis
        Dim vAxis As Vector3d = cs.Yaxis
        Dim ap As RegionAreaProperties = reg.AreaProperties(origin, uAxis, vAxis)
        Dim plane As Plane = New Plane(origin, uAxis, vAxis)
        Return plane.EvaluatePoint(ap.Centroid)
    End Function
End Module
End Namespace
