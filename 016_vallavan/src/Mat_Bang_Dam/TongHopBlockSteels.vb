' Collects the steel bar blocks in the current selection and turns them into a schedule. The
' schedule is grouped, numbered and drawn as a table of blocks. TongHopThanhThep fits a region to
' each "thep-loai" block using GetSteelRegion. It sums every "CT" bar into one row and merges
' matching bars. Each row is then numbered by plan position, and tapered sets are split into one
' row per length. DrawTable places a header, then each member's title block and row blocks,
' stacked downward. InitBLocks writes the embedded TempThep.dwg library next to the assembly if it
' is missing, then loads it.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module TongHopBlockSteels
    Public Function TongHopThanhThep(TenCK As String, SoluongCK As String) As List(Of CauKienInfor)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = doc.Editor

        ' With no block references in the selection, an empty list is returned before the document
        ' is locked or a transaction starts.
        Dim ids = EDs.Select(ed, 0, "*INSERT")
        If ids.Count = 0 Then Return New List(Of CauKienInfor)
        ' These plans are searched for each block's position. A block that lies inside no plan
        ' gets Nothing, and GetSteelRegion then keeps the plain rectangle.
        Dim Plans1 As List(Of Plan) = ed.GetPlans
        Dim _CauKien As New CauKienInfor() With {
            .TenCK = TenCK,
            .SoluongCK = SoluongCK,
            .Steels = New List(Of SteelInfor)()
        }
        Dim _Steels As New List(Of SteelInfor)
        Using doc.LockDocument
            Dim _Database As Database = doc.Database
            Try
                Using tr = _Database.TransactionManager.StartTransaction
                    ' The first "CT" bar met in the sorted loop becomes this accumulator and is
                    ' changed in place. Later CT bars only add to its L2.
                    Dim thepLoai As SteelInfor = Nothing
                    Dim regions As New List(Of SteelRegion)

                    For Each id In ids
                        ' Opened for write because KHT attributes on these references are
                        ' rewritten later through the BRS lists, inside this same transaction.
                        Dim br = TryCast(tr.GetObject(id, OpenMode.ForWrite), BlockReference)

                        If br Is Nothing Then Continue For

                        Dim RealName = br.RealName
                        If RealName.Any("thep-loai") Then
                            ' Takes the first plan whose Coordinates50 passes Coords.Inside for
                            ' the block's insertion point.
                            Dim stPlan = Plans1.FirstOrDefault(Function(x) Coords.Inside(br.Position, x.Coordinates50))
                            Dim ln1 As Line = Nothing, ln2 As Line = Nothing
                            Dim SteelRegion = GetSteelRegion(br, stPlan, ln1, ln2, _CauKien)
                            Dim SteelInfor As SteelInfor = SteelRegion.SteelInfor
                            SteelInfor.LEG1 = br.Property("leg1")
                            SteelInfor.LEG2 = br.Property("leg2")
                            SteelInfor.BlockReference = br
                            regions.Add(SteelRegion)
                            ' ln1 and ln2 are set only when the two fitted sides differ by more
                            ' than 5 in length. For example, sides of 3000 and 2400 give Max 3000
                            ' and Min 2400. Otherwise Max, Min and Distance are left as the
                            ' constructor set them.
                            If ln1 IsNot Nothing AndAlso ln2 IsNot Nothing Then
                                SteelInfor.Max = Math.Max(ln1.Length, ln2.Length)
                                SteelInfor.Min = Math.Min(ln1.Length, ln2.Length)
                                SteelInfor.Distance = TimGiaoCat.MinDist(ln1.StartPoint, ln2)
                            End If

                            If stPlan IsNot Nothing Then
                                ' PlanCentroid is the centre of the plan boundary's bounding box.
                                ' It is the first sort key when rows are numbered, so bars in one
                                ' plan get neighbouring marks.
                                SteelInfor.PlanCentroid = stPlan.Boundary.Bounds.Value.MinPoint.MidPointTo(stPlan.Boundary.Bounds.Value.MaxPoint)
                            End If
                        End If
                    Next

                    ' Horizontal centre lines (start and end Y within 0.1) are sorted by Y, then
                    ' X. Vertical ones are sorted by X, then Y. All other regions are sorted by
                    ' the bounding-box corner of their centre line.
                    Dim regions1 = regions.Where(Function(x) Maths.Eq(x.Center.StartPoint.Y, x.Center.EndPoint.Y, 0.1)).OrderBy(Function(x) x.Center.StartPoint.Y).ThenBy(Function(x) x.Center.StartPoint.X)
                    Dim regions2 = regions.Where(Function(x) Maths.Eq(x.Center.StartPoint.X, x.Center.EndPoint.X, 0.1)).OrderBy(Function(x) x.Center.StartPoint.X).ThenBy(Function(x) x.Center.StartPoint.Y)
                    Dim regions00 = (From x In regions.Except(regions1).Except(regions2) Order By x.Center.Bounds.Value.MinPoint.X, x.Center.Bounds.Value.MinPoint.Y)

                    ' This order decides which CT bar becomes thepLoai. It also decides which bar
                    ' becomes the kept row that later equal bars merge into.
                    For Each reg In regions1.Union(regions2).Union(regions00)
                        Dim _SteelInfor = reg.SteelInfor
                        If _SteelInfor.SH.ToUpper = "CT" Then
                            If thepLoai Is Nothing Then
                                thepLoai = _SteelInfor
                                ' The first CT bar's L2 is replaced by its total length L2 × SL1,
                                ' rounded to 0.1. For example, L2 1200 with SL1 3 gives 3600, and
                                ' a later CT bar with 800 × 2 raises it to 5200.
                                thepLoai.L2 = Math.Round(_SteelInfor.L2.ToDouble * _SteelInfor.SL1.ToDouble, 1).ToString
                            Else
                                thepLoai.L2 = Math.Round(thepLoai.L2.ToDouble +
                                        _SteelInfor.L2.ToDouble * _SteelInfor.SL1.ToDouble, 1).ToString
                                'chieu dat thep loai
                                thepLoai.DAI = thepLoai.L2
                                'không cần gia công uốn, chi can hieu chỉnh lại
                                thepLoai.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(CDec(thepLoai.DAI.ToDouble), CDec(thepLoai.DK.ToDouble)).ToString
                                'chieu dat thep loai
                            End If

                        Else
                            ' A non-CT bar matches a kept row only when RealName is equal and
                            ' every size agrees within its tolerance. The tolerances are 0.1 for
                            ' DK, 0.01 for DAI, and 1.0 for L1–L7, D, Buoc, SV, H, R and M.
                            Dim found As SteelInfor = _Steels.FirstOrDefault(Function(x) x.RealName = _SteelInfor.RealName AndAlso
                                                          Maths.Eq(x.DK.ToDouble, _SteelInfor.DK.ToDouble, 0.1) AndAlso
                                                          Maths.Eq(x.DAI.ToDouble, _SteelInfor.DAI.ToDouble, 0.01) AndAlso
                                                          Maths.Eq(x.L1.ToDouble, _SteelInfor.L1.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L2.ToDouble, _SteelInfor.L2.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L3.ToDouble, _SteelInfor.L3.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L4.ToDouble, _SteelInfor.L4.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L5.ToDouble, _SteelInfor.L5.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L6.ToDouble, _SteelInfor.L6.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.L7.ToDouble, _SteelInfor.L7.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.D.ToDouble, _SteelInfor.D.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.Buoc.ToDouble, _SteelInfor.Buoc.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.SV.ToDouble, _SteelInfor.SV.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.H.ToDouble, _SteelInfor.H.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.R.ToDouble, _SteelInfor.R.ToDouble, 1.0) AndAlso
                                                          Maths.Eq(x.M.ToDouble, _SteelInfor.M.ToDouble, 1.0))
                            ' A kept row whose Max and Min differ by more than 10 is a tapered set
                            ' and is never merged into. A matching bar then becomes a row of its
                            ' own.
                            If found IsNot Nothing AndAlso Maths.Eq(found.Max, found.Min, 10.0) Then
                                'THAY THANH THEP BANG CAC BLOCK CO NGUYEN NHÓM chi so .SH
                                found.BRS.Add(_SteelInfor.BlockReference)
                                found.LNS.Add(reg.Center)
                                ' Quantities are summed as integers, with unparsable text counted
                                ' as 0. For example, "4" plus "3" gives "7", and SLA is kept equal
                                ' to SL1.
                                found.SL1 = (Maths.ToInt(found.SL1, 0) + Maths.ToInt(_SteelInfor.SL1, 0)).ToString
                                found.SLA = found.SL1
                            Else
                                _Steels.Add(_SteelInfor)
                            End If

                        End If
                    Next
                    Dim T_SH_uont As Boolean = False

                    If _Steels.Count > 0 OrElse thepLoai IsNot Nothing Then
                        ' LINQ OrderBy is stable, so rows with the same plan centroid keep the
                        ' order from the loop above.
                        _Steels = _Steels.OrderBy(Function(x) x.PlanCentroid.X).ThenBy(Function(x) x.PlanCentroid.Y).ToList
                        For Each _Steel In _Steels
                            ' The mark is the 1-based position after sorting, so the third row
                            ' gets "3".
                            _Steel.SH = (_Steels.IndexOf(_Steel) + 1).ToString
                            For Each br In _Steel.BRS
                                ' With T_SH_uont False, only references whose KHT attribute is "*"
                                ' receive the new mark. References that already carry a mark keep
                                ' it.
                                If T_SH_uont OrElse
                                                br.Attribute("KHT") = "*" Then
                                    br.Attribute("KHT", _Steel.SH)
                                End If
                            Next
                        Next
                        ' thepLoai is appended only inside this branch and after numbering, so it
                        ' gets no new SH. It is appended even when no other bar exists.
                        If thepLoai IsNot Nothing Then
                            ' Bars of diameter below 10 are switched to the "TH.3" block before
                            ' the row is added.
                            If thepLoai.DK.ToDouble < 10 Then thepLoai.Block = "TH.3"
                            thepLoai.SL1 = "1"
                            thepLoai.SLA = "1"
                            'chieu dat thep loai = chieu dai uon
                            thepLoai.DAI = thepLoai.L2
                            'không cần gia công uốn, chi can hieu chỉnh lại
                            thepLoai.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(CDec(thepLoai.DAI.ToDouble), CDec(thepLoai.DK.ToDouble)).ToString
                            'chieu dat thep loai
                            _Steels.Add(thepLoai)
                        End If
                    End If

                    For Each st In _Steels
                        ' A row is split into individual lengths only when it is tapered: Max and
                        ' Min differ by more than 0.1, Distance exceeds 100, and Max + Min exceeds
                        ' 100. All other rows are added unchanged at the end of the loop.
                        If Not Maths.Eq(st.Max, st.Min, 0.1) AndAlso st.Distance > 100 AndAlso st.Max + st.Min > 100 Then
                            Dim SL = st.SL1.ToInt
                            If SL > 0 Then
                                ' Step between lengths. For example, Max 3000, Min 2400 and SL 4
                                ' give 150, so the lengths are 2400, 2550, 2700 and 2850.
                                Dim L2 As Double = (st.Max - st.Min) / SL
                                Dim i As Integer = 0
                                ' The −1 margin stops the loop before it emits a length equal to
                                ' Max itself. In the example above, i = 4 gives 3000, which is not
                                ' below 2999.
                                While st.Min + i * L2 < st.Max - 1
                                    Dim s As New SteelInfor With {
                                    .Block = st.Block,
                                    .DK = st.DK,
                                    .RealName = st.RealName
                                }
                                    s.M = st.M
                                    s.L1 = st.L1
                                    ' Each split row keeps the parent's shape values and only its
                                    ' L2 changes, rounded to a multiple of 1.
                                    s.L2 = SteelInfor.Round(st.Min + i * L2, 1.0).ToString
                                    s.L3 = st.L3
                                    s.L4 = st.L4
                                    s.L5 = st.L5
                                    s.L6 = st.L6
                                    s.L7 = st.L7
                                    s.D = st.D

                                    s.SL1 = "1"
                                    s.SLA = "1"
                                    ' When this length and the next round to the same multiple of
                                    ' 5, they become one row with quantity 2 and the next step is
                                    ' skipped. The i + 1 < SL test keeps the pair inside the set.
                                    If i + 1 < SL AndAlso SteelInfor.Round(st.Min + i * L2, 5.0) = SteelInfor.Round(st.Min + (1 + i) * L2, 5.0) Then
                                        s.SL1 = "2"
                                        s.SLA = "2"
                                        i += 1
                                    End If
                                    ' GetDAI runs after L2 and the quantity are set on s, so it
                                    ' sees this row's final values.
                                    s.GetDAI()
                                    i += 1
                                    ' The sub-mark uses i after it is incremented. With parent "3"
                                    ' and unpaired rows, the marks are "3T1", "3T2" and so on. If
                                    ' the first two lengths pair, that row is "3T2" and the next
                                    ' is "3T3".
                                    s.SH = st.SH & "T" & i.ToString
                                    _CauKien.Steels.Add(s)
                                End While
                                ' A split row is not added itself; only its pieces are added. If
                                ' SL is 0, negative or unparsable, the loop is skipped and the
                                ' original row falls through to be added whole.
                                Continue For
                            End If
                        End If
                        _CauKien.Steels.Add(st)
                    Next

                    ' An exception skips Commit, so KHT edits are rolled back when the transaction
                    ' is disposed, and an empty list is returned.
                    tr.Commit()
                End Using
            Catch ex As Exception
                ' The error message is printed and the caller gets an empty list rather than a
                ' partial one.
                EDs.WriteLine(vbLf & "Error: " & ex.Message)
                Return New List(Of CauKienInfor)

            End Try
        End Using
        Return _CauKien.ConvertToList
    End Function

    ''' <summary>
    ''' Overload for callers that need only the region. The fitted side lines are discarded.
    ''' </summary>
    Public Function GetSteelRegion(br As BlockReference, plan As Plan, Optional ukck As CauKienInfor = Nothing) As SteelRegion
        Dim ln1 As Line = Nothing, ln2 As Line = Nothing
        Return GetSteelRegion(br, plan, ln1, ln2, ukck)
    End Function
    Public Function GetSteelRegion(br As BlockReference, plan As Plan, ByRef ln1 As Line, ByRef ln2 As Line, Optional ukck As CauKienInfor = Nothing) As SteelRegion
        ' The four guide points are offsets from the insertion point. p1 lies L3 along the block's
        ' rotation and p2 lies L1 against it. pup lies D1 to the left and pdown D2 to the right.
        ' For example, at rotation 0 from (0,0) with L3 1000 and L1 500, p1 is (1000,0) and p2 is
        ' (-500,0).
        Dim p1 = br.Position.Polar(br.Rotation, br.DoubleProperty("L3"))
        Dim p2 = br.Position.Polar(br.Rotation + PI, br.DoubleProperty("L1"))
        Dim pup = br.Position.Polar(br.Rotation + PI / 2, br.DoubleProperty("D1"))
        Dim pdown = br.Position.Polar(br.Rotation - PI / 2, br.DoubleProperty("D2"))

        ' When ukck is Nothing, TenCK and SoluongCK come from a fresh CauKienInfor.
        Dim _SteelInfor As New SteelInfor(br, If(ukck, New CauKienInfor()).TenCK, If(ukck, New CauKienInfor()).SoluongCK, br.RealName)
        Dim DAI As Double = 0
        Dim bdR = GetSteelRegion(br, plan, p1, p2, pup, pdown, DAI, ln1, ln2)
        ' DAI here is the length measured by the overload below. It is the fitted length when the
        ' room edges were used, else the rectangle's.
        _SteelInfor.UpdateThepLoai(br.RealName, DAI)
        Dim region As New SteelRegion With {
            .SteelInfor = _SteelInfor,
            .Boundary = bdR,
            .Center = New Line(p1, p2)
        }
        Return region
    End Function

    Public Function GetSteelRegion(br As BlockReference, plan As Plan,
                                p1 As Point3d, p2 As Point3d, pup As Point3d, pdown As Point3d,
                                ByRef DAI As Double, ByRef ln1 As Line, ByRef ln2 As Line) As Curve

        ' vct1 runs along the bar from p1 to p2, and vct2 runs across it from pup to pdown. Both
        ' lengths are reused below as a size limit.
        Dim vct1 = p1.GetVectorTo(p2)
        Dim vct2 = pup.GetVectorTo(pdown)

        '***********1/ ve ra va doan, lay doan thang xanh *******************

        Dim d0 As Point3d = Coords.Intersect1(pup, pup + vct1, p1, p1 + vct2)
        Dim d1 As Point3d = Coords.Intersect1(pdown, pdown + vct1, p1, p1 + vct2)

        Dim d3 As Point3d = Coords.Intersect1(pdown, pdown + vct1, p2, p2 + vct2)
        Dim d2 As Point3d = Coords.Intersect1(pup, pup + vct1, p2, p2 + vct2)


        ' The vertex order d0, d1, d3, d2, d0 walks around the quadrilateral's edge and closes it.
        Dim bdry As Curve = Curves.FromVertexs(New Point3d() {d0, d1, d3, d2, d0})
        ' DAI is the mean of the two long sides, d0–d2 along pup and d1–d3 along pdown.
        DAI = 0.5 * (d0.Dist2d(d2) + d1.Dist2d(d3))

        ' Colour 6 marks the plain rectangle, and colour 3 marks a boundary fitted to room edges.
        bdry.ColorIndex = 6

        ' Without a plan, or for a plan named "XMBMT", the rectangle is kept.
        If plan Is Nothing Then Return bdry
        '***********2/ lay edge trong phòng gần điểm insert block *************

        If plan.Xname = "XMBMT" Then Return bdry

        ' cr1 is the curve closest to p1, first among Boundaries50, then among Edges. It is
        ' accepted only if it lies within 500; cr2 is found the same way for p2.
        Dim cr1 As Curve = plan.Boundaries50.OrderBy(Function(x) TimGiaoCat.MinDist(x, p1)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p1) < 500)
        If cr1 Is Nothing Then cr1 = plan.Edges.OrderBy(Function(x) TimGiaoCat.MinDist(x, p1)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p1) < 500)
        Dim cr2 As Curve = plan.Boundaries50.OrderBy(Function(x) TimGiaoCat.MinDist(x, p2)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p2) < 500)
        If cr2 Is Nothing Then cr2 = plan.Edges.OrderBy(Function(x) TimGiaoCat.MinDist(x, p2)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p2) < 500)

        ' The rectangle is kept if either end has no edge nearby. It is also kept when both ends
        ' of cr1 are the same distance from cr2 within 1, as with parallel edges or cr1 and cr2
        ' being the same curve.
        If cr1 Is Nothing OrElse cr2 Is Nothing OrElse Maths.Eq(TimGiaoCat.MinDist(cr1.StartPoint, cr2, True), TimGiaoCat.MinDist(cr1.EndPoint, cr2, True), 1) Then
            Return bdry
        End If

        '*** 4 canh cua polyline xoay theo huong main trong phong 
        'if d0,d1 thuoc cr1:push xuong ep xuong
        'tuong tu, if d2,d3 thuoc cr2: push len

        Try
            ' The corners are moved along the pup and pdown lines onto the room edges cr1 and cr2,
            ' so the region follows the room instead of the bar ends.
            d0 = Coords.Intersect1(pup, pup + vct1, cr1.StartPoint, cr1.EndPoint)
            d1 = Coords.Intersect1(pdown, pdown + vct1, cr1.StartPoint, cr1.EndPoint)

            cr1.MCRTryExtend(d0)
            cr1.MCRTryExtend(d1)

            d3 = Coords.Intersect1(pdown, pdown + vct1, cr2.StartPoint, cr2.EndPoint)
            d2 = Coords.Intersect1(pup, pup + vct1, cr2.StartPoint, cr2.EndPoint)

            cr2.MCRTryExtend(d3)
            cr2.MCRTryExtend(d2)

            Dim bdry0 = 0.5 * (d0.Dist2d(d2) + d1.Dist2d(d3))
            ' The fitted shape is rejected if its mean side length exceeds twice the sum of vct1
            ' and vct2. For example, with lengths 1500 and 400 the limit is 3800.
            If bdry0 > 2 * (vct2.Length + vct1.Length) Then Return bdry

            Dim ln_1 As New Line(d0, d2)
            Dim ln_2 As New Line(d1, d3)
            Dim objectCollection As New DBObjectCollection From {cr1, cr2, ln_1, ln_2}
            ' The side lines are returned only when they differ by more than 5. This is what marks
            ' a tapered set in TongHopThanhThep.
            If Not Maths.Eq(ln_1.Length, ln_2.Length, 5.0) Then
                ln1 = ln_1
                ln2 = ln_2
            End If
            DAI = 0.5 * (d0.Dist2d(d2) + d1.Dist2d(d3))
            If DAI > 2 * (vct2.Length + vct1.Length) Then Return bdry

            ' The two edges and two side lines are joined. The result is used only if exactly one
            ' curve comes back; otherwise the count is printed and the rectangle is returned.
            objectCollection = Curves.TryCombine(objectCollection)
            If objectCollection.Count = 1 AndAlso TypeOf objectCollection(0) Is Curve Then
                bdry = TryCast(objectCollection(0), Curve)
                bdry.ColorIndex = 3
                Return bdry
            Else
                EDs.Princ("TryCombine result=" & objectCollection.Count)
            End If
        Catch
        End Try

        ' This line is also reached when an exception inside the Try is swallowed. In that case
        ' DAI, ln1 and ln2 keep any values assigned before the failure.
        Return bdry
    End Function

    ''' <summary>
    ''' The header preview is the "B.BangDau" block if it exists, else a 1890 × 230 rectangle. It
    ''' only shows the jig; the overload below creates its own copies.
    ''' </summary>
    Public Sub DrawTable(CauKiens As List(Of CauKienInfor))
        Dim Database1 As Database = HostApplicationServices.WorkingDatabase
        Dim objectCollection As DBObjectCollection = New DBObjectCollection()
        Dim bangDauId As ObjectId = Tbls.Search(Database1, "B.BangDau", Tbls.TBType.Block)
        Dim InsertionPoint = Point3d.Origin
        If bangDauId <> ObjectId.Null Then
            objectCollection.Add(New BlockReference(Point3d.Origin, bangDauId))
        Else
            objectCollection.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
        End If
        Dim keyword As String = ""
        ' If the point prompt does not end with OK, for example when cancelled, nothing is drawn.
        If Jigs.JigTranslation(objectCollection, InsertionPoint, "", keyword, vbLf & "Xác định điểm: ") <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return

        DrawTable(CauKiens, InsertionPoint)
    End Sub

    Public Sub DrawTable(CauKiens As List(Of CauKienInfor), pt0 As Point3d)
        Dim Database1 As Database = HostApplicationServices.WorkingDatabase
        Dim objectCollection As DBObjectCollection = New DBObjectCollection()
        Dim bangDauId As ObjectId = Tbls.Search(Database1, "B.BangDau", Tbls.TBType.Block)
        If bangDauId <> ObjectId.Null Then
            objectCollection.Add(New BlockReference(Point3d.Origin, bangDauId))
        Else
            objectCollection.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
        End If

        ' Khoi_Tao_sxcad runs before the transaction, so the LA_DUT and LA_BT layers it supplies
        ' are available for SetLayer below.
        Using Curs.Document.LockDocument
            Try
                mdl_setup_sxcad.Khoi_Tao_sxcad()
                Using tr As Transaction = Curs.Start(Nothing)
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(Database1.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    Dim ObjectsToTransform As DBObjectCollection = objectCollection
                    Dim displacement As Matrix3d = Matrix3d.Displacement(pt0.GetAsVector())

                    For Each Item As Entity In ObjectsToTransform
                        Item.TransformBy(displacement)
                        Item.ToDatabase(tr, btr)
                        Tbls.SetLayer(Item, mdl_setup_sxcad.LA_DUT)
                    Next
                    ' Rows start 230 below the chosen point, matching the header placeholder's
                    ' height.
                    pt0 = New Point3d(pt0.X, pt0.Y - 230, 0)
                    ' Hpc is the total height already used by earlier members. Each member's title
                    ' starts that far below the header.
                    Dim Hpc As Double = 0
                    'giai ten
                    For Each ck In CauKiens
                        ' A member with no steels gets neither a title block nor rows.
                        If ck.Steels.Count = 0 Then Continue For
                        Dim InsertionPoint As Point3d = New Point3d(pt0.X, pt0.Y - Hpc, 0)
                        Dim bTenCK As ObjectId = Tbls.Search(Database1, "B.BangDauCK", Tbls.TBType.Block)
                        ' The title block is created now but added to the drawing only after its
                        ' rows. That way its Height can be set to the rows' total height.
                        Dim brKHT As BlockReference = If(bTenCK <> ObjectId.Null, New BlockReference(InsertionPoint, bTenCK), Nothing)


                        Dim Hpk As Double = 0
                        For Each st In ck.Steels

                            ' Rows sit 150 to the right of the member's title column. Each one
                            ' starts Hpk below the previous start.
                            Dim InsertionPoint1 As Point3d = New Point3d(InsertionPoint.X + 150, InsertionPoint.Y - Hpk, 0)
                            ' Convert runs before st.Block is looked up, so the block searched for
                            ' is the one left after Convert.
                            st.Convert
                            Dim ObjectId As ObjectId = Tbls.Search(Database1, st.Block, Tbls.TBType.Block)

                            If ObjectId <> ObjectId.Null Then
                                Dim br As BlockReference = New BlockReference(InsertionPoint1, ObjectId)
                                br.ToDatabase(tr, btr)
                                Tbls.SetLayer(br, mdl_setup_sxcad.LA_DUT)
                                st.SaveTo(br)
                                Dim atts = br.Initial(tr)
                                Dim h = Defs.GetHeight(br, st.Block)
                                ' The row is moved down by its own height h, and Hpk grows by the
                                ' same h, so the next row begins below this one.
                                br.TransformBy(Matrix3d.Displacement(New Vector3d(0, -h, 0)))


                                For Each att In atts
                                    ' Each attribute is filled from the SteelInfor property named
                                    ' by its tag. A property that returns Nothing gives empty
                                    ' text.
                                    Dim val = BlockReferenceExtensions.GetProperty(st, att.Tag)
                                    att.TextString = If(val Is Nothing, "", val.ToString)
                                Next

                                EDs.WriteLine("Preparing set Leg1/Leg2=" & If(st.LEG1 IsNot Nothing, st.LEG1.ToString, "") & "/" & If(st.LEG2 IsNot Nothing, st.LEG2.ToString, ""))

                                ' Leg values are written only when the block read them. Bars built
                                ' during splitting never set LEG1 or LEG2.
                                If st.LEG1 IsNot Nothing Then
                                    br.Property("leg1", st.LEG1)
                                    EDs.Princ("leg1=" & st.LEG1 & st.LEG1.GetType().Name)
                                End If
                                If st.LEG2 IsNot Nothing Then
                                    br.Property("leg2", st.LEG2)
                                    EDs.Princ("leg2=" & st.LEG2 & st.LEG2.GetType().Name)
                                End If

                                ' A 1740-long rule on layer LA_BT runs from each row's position.
                                ' It carries the same xdata tag as the title block.
                                Dim ln As New Line(br.Position, New Point3d(br.Position.X + 1740, br.Position.Y, 0))
                                Tbls.SetLayer(ln, mdl_setup_sxcad.LA_BT)
                                ln.ToDatabase(tr, btr)
                                Xdatas.AddXdata(ln, "MIVELIA.IXSATOR.ZALDEZO.BDCK", "B.BangDauCK")

                                Hpk += h
                            Else
                                ' A row whose block is missing is skipped with a message and adds
                                ' nothing to Hpk.
                                EDs.WriteLine(vbLf & "Không tìm thấy block: " & st.Block)
                            End If
                        Next
                        If brKHT IsNot Nothing Then
                            brKHT.ToDatabase(tr, btr)
                            Tbls.SetLayer(brKHT, mdl_setup_sxcad.LA_DUT)
                            Dim atts = brKHT.Initial(tr)
                            For Each att In atts
                                If att.Tag.Any("TenCK") Then att.TextString = ck.TenCK
                                If att.Tag.Any("SoluongCK") Then att.TextString = "SL: " & ck.SoluongCK
                            Next

                            ' Height is the sum of this member's row heights. It is 0 if none of
                            ' its blocks were found.
                            brKHT.SetPros("Height", Hpk)

                            Xdatas.AddXdata(brKHT, "MIVELIA.IXSATOR.ZALDEZO.BDCK", "B.BangDauCK")
                        End If
                        Hpc += Hpk
                    Next
                    tr.Commit()
                End Using
            Catch ex As Exception
                ' An exception skips Commit, so everything added in this call is dropped when the
                ' transaction is disposed.
                EDs.WriteLine(vbLf & "Error: " & ex.Message)

            End Try


        End Using
    End Sub

    ''' <summary>
    ''' Returns the folder holding the running assembly; InitBLocks looks for its Data folder there.
    ''' </summary>
    Public Function GetPath() As String
        Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim projectDirectory As String = System.IO.Path.GetDirectoryName(assemblyPath)
        Return projectDirectory
    End Function

    Public Sub InitBLocks(db As Database)

        ' If the Data folder is missing, WriteAllBytes throws and the message is printed. The
        ' later Exists check is then false, so InitialDWG is not called.
        Dim plancadFilePath As String = GetPath() & "\Data\TempThep.dwg"
        If Not System.IO.File.Exists(plancadFilePath) Then
            Try
                System.IO.File.WriteAllBytes(plancadFilePath, My.Resources.ThuVien)
            Catch ex As Exception
                EDs.WriteLine(vbLf & "Error: " & ex.Message)
            End Try
        End If
        If System.IO.File.Exists(plancadFilePath) Then
            BlockReferenceExtensions.InitialDWG(plancadFilePath, True, True, True)
        End If
    End Sub

End Module
End Namespace
