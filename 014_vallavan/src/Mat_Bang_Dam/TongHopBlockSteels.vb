' Collects steel-item blocks from the user's selection into one component and draws them as a
' table. TongHopThanhThep opens each selected block that passes the Any("thep-loai") test and
' builds a SteelRegion for it through GetSteelRegion. It then merges matching items, numbers them
' into each block's KHT attribute, and splits tapered items into stepped pieces. DrawTable asks
' for an insertion point with a jig, loads library blocks from an embedded drawing through
' InitBLocks, and stacks a component header plus one row block per steel below the table header.
Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_bang_dam
    Module TongHopBlockSteels
        ''' <summary>
        ''' Returns an empty list when the selection has no block references or when anything inside
        ''' the transaction throws. Otherwise it returns result.ConvertToList for the single
        ''' CauKienInfor built here. Blocks are opened ForWrite because KHT attributes are written,
        ''' and the commit happens only at the end, so an error discards every attribute change.
        ''' </summary>
        Function TongHopThanhThep(TenCK As String, SoluongCK As String) As List(Of CauKienInfor)
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim brs = EDs.Select(ed, 0, "*INSERT")
            If brs.Count = 0 Then
                Return New List(Of CauKienInfor)
            End If

            ' Plans are read once and reused for every block to find the plan that contains the
            ' block's insertion point.
            Dim plans = ed.GetPlans

            Dim result = New CauKienInfor With {
                .TenCK = TenCK,
                .SoluongCK = SoluongCK,
                .Steels = New List(Of SteelInfor)
                }


            Dim steels As New List(Of SteelInfor)
            Using lock = doc.LockDocument
                Dim db = doc.Database

                Try
                    Using ts = db.TransactionManager.StartTransaction
                        ' Gathers every item whose SH is "CT" into one accumulated entry instead
                        ' of separate rows.
                        Dim CT6 As SteelInfor = Nothing
                        Dim Regions As New List(Of SteelRegion)

                        For Each id In brs
                            Dim br As BlockReference = TryCast(ts.GetObject(id, OpenMode.ForWrite), BlockReference)
                            If br Is Nothing Then
                                Continue For
                            End If
                            Dim _realname = br.RealName

                            If _realname.Any("thep-loai") Then
                                ' This is the first plan whose Coordinates50 polygon contains the
                                ' insertion point, or Nothing when the block lies outside every
                                ' plan. In that case GetSteelRegion keeps the plain rectangle and
                                ' PlanCentroid is not set.
                                Dim plan = plans.FirstOrDefault(Function(x) Coords.Inside(br.Position, x.Coordinates50))
                                Dim ln1 As Line = Nothing
                                Dim ln2 As Line = Nothing
                                Dim sR = GetSteelRegion(br, plan, ln1, ln2, result)
                                Dim st = sR.SteelInfor
                                ' The leg values are kept so that DrawTable can copy them onto the
                                ' row block it draws for this item.
                                st.LEG1 = br.Property("leg1", Nothing)
                                st.LEG2 = br.Property("leg2", Nothing)
                                st.BlockReference = br
                                Regions.Add(sR)
                                ' GetSteelRegion sets ln1 and ln2 only when the region was fitted
                                ' to plan curves and its two long sides differ by more than 5,
                                ' that is, a tapered item. Max and Min then hold the longer and
                                ' shorter side, and Distance holds the gap between them.
                                If ln1 IsNot Nothing AndAlso ln2 IsNot Nothing Then
                                    st.Max = Math.Max(ln1.Length, ln2.Length)
                                    st.Min = Math.Min(ln1.Length, ln2.Length)
                                    st.Distance = TimGiaoCat.MinDist(ln1.StartPoint, ln2, False)
                                End If

                                If plan IsNot Nothing Then
                                    ' The centre of the plan boundary's bounding box. It is used
                                    ' later to number items by plan position.
                                    st.PlanCentroid = plan.Boundary.Bounds.Value.MinPoint.MidPointTo(plan.Boundary.Bounds.Value.MaxPoint, 0.5)
                                End If


                            End If
                        Next

                        ' Regions are grouped into horizontal centre lines (start and end Y within
                        ' 0.1), vertical ones (X within 0.1) and the rest, each group sorted by
                        ' position. Iterating the groups in that order decides which block becomes
                        ' the surviving entry of a merged group. Union also drops a region that
                        ' lands in both groups, such as one with a zero-length centre line.
                        Dim xlevel = Regions.Where(Function(x) Eq(x.Center.StartPoint.Y, x.Center.EndPoint.Y, 0.1)).OrderBy(Function(x) x.Center.StartPoint.Y).ThenBy(Function(x) x.Center.StartPoint.X)
                        Dim ylevel = Regions.Where(Function(x) Eq(x.Center.StartPoint.X, x.Center.EndPoint.X, 0.1)).OrderBy(Function(x) x.Center.StartPoint.X).ThenBy(Function(x) x.Center.StartPoint.Y)
                        Dim leftList = Regions.Except(xlevel).Except(ylevel).OrderBy(Function(x) x.Center.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Center.Bounds.Value.MinPoint.Y)

                        Princ("cssx=" & xlevel.Count, "")
                        Princ("cssy=" & ylevel.Count, "")
                        Princ("cssleft=" & leftList.Count, "")
                        Dim enableDebug = False And xlevel.Count + ylevel.Count + leftList.Count < 5
                        For Each sR In xlevel.Union(ylevel).Union(leftList)
                            Dim st = sR.SteelInfor

                            If enableDebug Then
                                Princ("steel: " & st.SH & " Min/Max=" & st.Min & "/" & st.Max, "")
                                Princ("steel: " & st.Distance, "")
                                Princ("steel: L1/2=" & st.L1 & "/" & st.L2, "")
                            End If


                            ' The first CT item becomes the accumulator with L2 = L2 × SL1, and
                            ' each later one adds its own L2 × SL1, rounded to one decimal.
                            ' Example: L2 100 with SL1 2, then L2 50 with SL1 3, gives 200 and
                            ' then 350. The individual CT items are not added to steels.
                            If st.SH.ToUpper = "CT" Then
                                If CT6 Is Nothing Then
                                    CT6 = st
                                    CT6.L2 = Math.Round(ToDouble(st.L2, 0) * ToDouble(st.SL1, 0), 1).ToString
                                Else
                                    CT6.L2 = Math.Round(ToDouble(CT6.L2, 0) + ToDouble(st.L2, 0) * ToDouble(st.SL1, 0), 1).ToString
                                    CT6.DAI = CT6.L2
                                    CT6.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(CT6.DAI, 0), ToDouble(CT6.DK, 0)).ToString
                                End If

                            Else
                                ' A non-CT item merges into an earlier entry only when the real
                                ' names match, DK agrees within 0.1, DAI within 0.01 and every
                                ' shape value within 1.
                                Dim stec = steels.FirstOrDefault(Function(x) x.RealName = st.RealName _
                                                    AndAlso Eq(ToDouble(x.DK, 0), ToDouble(st.DK, 0), 0.1) _
                                                    AndAlso Eq(ToDouble(x.DAI, 0), ToDouble(st.DAI, 0), 0.01) _
                                                    AndAlso Eq(ToDouble(x.L1, 0), ToDouble(st.L1, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L2, 0), ToDouble(st.L2, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L3, 0), ToDouble(st.L3, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L4, 0), ToDouble(st.L4, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L5, 0), ToDouble(st.L5, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L6, 0), ToDouble(st.L6, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.L7, 0), ToDouble(st.L7, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.D, 0), ToDouble(st.D, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.Buoc, 0), ToDouble(st.Buoc, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.SV, 0), ToDouble(st.SV, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.H, 0), ToDouble(st.H, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.R, 0), ToDouble(st.R, 0), 1) _
                                                    AndAlso Eq(ToDouble(x.M, 0), ToDouble(st.M, 0), 1))
                                ' A match is also refused when the earlier entry is tapered (Max
                                ' and Min more than 10 apart), so each tapered item keeps its own
                                ' row. When merging, the block is appended to BRS so it receives
                                ' the same KHT number below, and the counts add, for example 2 + 3
                                ' gives 5.
                                If stec Is Nothing OrElse Not Eq(stec.Max, stec.Min, 10) Then
                                    steels.Add(st)
                                Else
                                    stec.BRS.Add(st.BlockReference)
                                    stec.LNS.Add(sR.Center)

                                    stec.SL1 = (ToInt(stec.SL1, 0) + ToInt(st.SL1, 0)).ToString
                                    stec.SLA = stec.SL1


                                End If
                                If sR.Boundary IsNot Nothing Then
                                End If
                            End If
                        Next

                        Dim indexAll = True
                        ' Entries are sorted by PlanCentroid X, then Y, and SH becomes the 1-based
                        ' position. Because indexAll is True, every block in BRS has its KHT
                        ' overwritten, not just those holding "*". CT6 is appended only after
                        ' numbering, so it keeps SH "CT" and none of its blocks gets a number.
                        If steels.Count > 0 OrElse CT6 IsNot Nothing Then
                            steels = steels.OrderBy(Function(x) x.PlanCentroid.X).ThenBy(Function(x) x.PlanCentroid.Y).ToList
                            For Each st In steels
                                st.SH = (steels.IndexOf(st) + 1).ToString
                                For Each br In st.BRS
                                    If indexAll OrElse (br.Attribute("KHT", Nothing) = "*") Then
                                        br.Attribute("KHT", st.SH)
                                    End If
                                Next
                            Next

                            If CT6 IsNot Nothing Then
                                ' A CT total with DK below 10 switches to block "TH.3"; otherwise
                                ' its Block is left as it is. Its counts reset to 1 because the
                                ' quantities are already folded into L2.
                                If ToDouble(CT6.DK, 0) < 10 Then
                                    CT6.Block = "TH.3"
                                End If
                                CT6.SL1 = "1"
                                CT6.SLA = "1"
                                CT6.DAI = CT6.L2
                                CT6.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(CT6.DAI, 0), ToDouble(CT6.DK, 0)).ToString
                                steels.Add(CT6)
                            End If
                        End If

                        For Each st In steels
                            If steels.Count = 1 Then
                            End If
                        Next
                        ' An entry goes in whole when Max and Min agree within 0.1, when Distance
                        ' is at most 100, or when Max + Min is at most 100. Otherwise it is split
                        ' into pieces of stepped length.
                        For Each st In steels
                            If Eq(st.Max, st.Min, 0.1) Then
                                result.Steels.Add(st)
                            ElseIf st.Distance <= 100 Then
                                result.Steels.Add(st)
                            ElseIf st.Max + st.Min <= 100 Then
                                result.Steels.Add(st)
                            Else
                                ' The step is _h = (Max − Min) / SL1, and pieces take L2 = Min,
                                ' Min + h, … while that stays below Max − 1. Example: Min 1000,
                                ' Max 1400, SL1 4 gives h = 100 and pieces 1000, 1100, 1200 and
                                ' 1300 named T1 to T4. An SL1 of 0, or one that does not parse,
                                ' keeps the entry whole.
                                Dim _n = ToInt(st.SL1, 0)
                                If _n > 0 Then
                                    Dim _h = (st.Max - st.Min) / _n

                                    Dim _i = 0
                                    While st.Min + _i * _h < st.Max - 1
                                        Dim st2 = New SteelInfor()
                                        st2.Block = st.Block
                                        st2.DK = st.DK
                                        st2.RealName = st.RealName
                                        With st2
                                            .M = st.M
                                            .L1 = st.L1
                                            .L2 = SteelInfor.Round(st.Min + _i * _h, 1).ToString
                                            .L3 = st.L3
                                            .L4 = st.L4
                                            .L5 = st.L5
                                            .L6 = st.L6
                                            .L7 = st.L7
                                            .D = st.D

                                            .SL1 = "1"
                                            .SLA = "1"

                                            ' When this length and the next round to the same
                                            ' value at 5 decimals, they become one piece with
                                            ' count 2 and _i skips ahead. The suffix numbering
                                            ' therefore skips one as well.
                                            If _i + 1 < _n AndAlso SteelInfor.Round(st.Min + _i * _h, 5) = SteelInfor.Round(st.Min + (1 + _i) * _h, 5) Then
                                                .SL1 = "2"
                                                .SLA = "2"
                                                _i += 1
                                            End If

                                            ' Called after L2 and the counts are set, so it sees
                                            ' the piece's final values.
                                            .GetDAI()

                                            _i += 1

                                            ' SH is set after the increment, so suffixes start at
                                            ' T1.
                                            .SH = st.SH & "T" & _i.ToString
                                            result.Steels.Add(st2)
                                        End With
                                    End While
                                Else
                                    result.Steels.Add(st)
                                End If
                            End If
                        Next
                        ts.Commit()
                    End Using
                Catch ex As Exception
                    EDs.WriteLine(vbLf & "Error: " & ex.Message, "")
                    Return New List(Of CauKienInfor)
                End Try
            End Using
            Return result.ConvertToList
        End Function

        ''' <summary>
        ''' For callers that do not need the two side lines.
        ''' </summary>
        Function GetSteelRegion(br As BlockReference, plan As Plan, Optional ByVal ukck As CauKienInfor = Nothing) As SteelRegion
            Return GetSteelRegion(br, plan, Nothing, Nothing, ukck)
        End Function
        ''' <summary>
        ''' From the block's position and rotation, p2Left lies L3 ahead, p3Left lies L1 behind,
        ''' upPoint lies D1 to the left (rotation + 90°) and downPoint lies D2 to the right.
        ''' Example: position (0,0), rotation 0, L3 200, L1 300, D1 50, D2 50 gives the centre line
        ''' (200,0)–(−300,0) and side points (0,50) and (0,−50).
        ''' </summary>
        Function GetSteelRegion(br As BlockReference, plan As Plan, ByRef ln1 As Line, ByRef ln2 As Line, Optional ByVal ukck As CauKienInfor = Nothing) As SteelRegion
            Dim p2Left = br.Position.Polar(br.Rotation, br.DoubleProperty("L3", 0))
            Dim p3Left = br.Position.Polar(br.Rotation + Math.PI, br.DoubleProperty("L1", 0))
            Dim upPoint = br.Position.Polar(br.Rotation + 0.5 * Math.PI, br.DoubleProperty("D1", 0))
            Dim downPoint = br.Position.Polar(br.Rotation - 0.5 * Math.PI, br.DoubleProperty("D2", 0))
            ' If(ukck, New CauKienInfor) yields a Nothing name and count when no component is
            ' passed.
            Dim stif = New SteelInfor(br, If(ukck, New CauKienInfor).TenCK, If(ukck, New CauKienInfor).SoluongCK, br.RealName)
            Dim DAI As Double = 0
            Dim bound = TongHopBlockSteels.GetSteelRegion(br, plan, p2Left, p3Left, upPoint, downPoint, DAI, ln1, ln2)

            ' Runs after the constructor's SetValue, so besides storing the measured DAI in DAI,
            ' L2 and L3, it also resets CD, SL1, SLA, D, R, H, SV and Buoc to their fixed starting
            ' values.
            stif.UpdateThepLoai(br.RealName, DAI)

            Dim sR = New SteelRegion()
            sR.SteelInfor = stif
            sR.Boundary = bound
            sR.Center = New Line(p2Left, p3Left)
            Return sR

        End Function

        ''' <summary>
        ''' The region is a rectangle built from lines through pup and pdown parallel to p1→p2,
        ''' crossed with lines through p1 and p2 parallel to pup→pdown. DAI is the mean of its two
        ''' long sides. In the example above, the corners are (200,±50) and (−300,±50), and DAI is
        ''' 500. Colour 6 marks a plain rectangle and colour 3 a plan-fitted outline.
        ''' </summary>
        Function GetSteelRegion(br As BlockReference, plan As Plan, p1 As Point3d, p2 As Point3d, pup As Point3d, pdown As Point3d, ByRef DAI As Double, ByRef ln1 As Line, ByRef ln2 As Line) As Curve
            Dim vT = p1.GetVectorTo(p2)
            Dim vV = pup.GetVectorTo(pdown)

            Dim pIup = Coords.Intersect1(pup, pup + vT, p1, p1 + vV)
            Dim pIdn = Coords.Intersect1(pdown, pdown + vT, p1, p1 + vV)
            Dim patX2 = Coords.Intersect1(pdown, pdown + vT, p2, p2 + vV)
            Dim patX1 = Coords.Intersect1(pup, pup + vT, p2, p2 + vV)

            Dim bds = Curves.FromVertexs(New Point3d() {pIup, pIdn, patX2, patX1, pIup})
            DAI = 0.5 * (pIup.Dist2d(patX1) + pIdn.Dist2d(patX2))
            bds.ColorIndex = 6
            If plan Is Nothing Then Return bds

            ' Except in "XMBMT" plans, each end uses the nearest Boundaries50 curve within 500,
            ' falling back to Edges. The region is refitted only when both curves are found and
            ' the two ends of xb lie at different distances from xp (more than 1 apart), which
            ' excludes parallel supports.
            If plan.Xname <> "XMBMT" Then
                Dim xb = plan.Boundaries50.OrderBy(Function(x) TimGiaoCat.MinDist(x, p1, False)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p1, False) < 500)
                If xb Is Nothing Then
                    xb = plan.Edges.OrderBy(Function(x) TimGiaoCat.MinDist(x, p1, False)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p1, False) < 500)
                End If

                Dim xp = plan.Boundaries50.OrderBy(Function(x) TimGiaoCat.MinDist(x, p2, False)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p2, False) < 500)
                If xp Is Nothing Then
                    xp = plan.Edges.OrderBy(Function(x) TimGiaoCat.MinDist(x, p2, False)).FirstOrDefault(Function(x) TimGiaoCat.MinDist(x, p2, False) < 500)
                End If

                If xb IsNot Nothing AndAlso xp IsNot Nothing AndAlso Not Eq(TimGiaoCat.MinDist(xb.StartPoint, xp, True), TimGiaoCat.MinDist(xb.EndPoint, xp, True), 1) Then
                    ' Failed intersections or extensions are ignored. The corners keep whatever
                    ' values were assigned before the failure.
                    Try
                        pIup = Coords.Intersect1(pup, pup + vT, xb.StartPoint, xb.EndPoint)
                        pIdn = Coords.Intersect1(pdown, pdown + vT, xb.StartPoint, xb.EndPoint)
                        xb.MCRTryExtend(pIup)
                        xb.MCRTryExtend(pIdn)

                        patX2 = Coords.Intersect1(pdown, pdown + vT, xp.StartPoint, xp.EndPoint)
                        patX1 = Coords.Intersect1(pup, pup + vT, xp.StartPoint, xp.EndPoint)
                        xp.MCRTryExtend(patX2)
                        xp.MCRTryExtend(patX1)
                    Catch

                    End Try

                    Dim ln01 = New Line(pIup, patX1)
                    Dim ln02 = New Line(pIdn, patX2)

                    Dim nws = New DBObjectCollection()
                    nws.Add(xb)
                    nws.Add(xp)
                    nws.Add(ln01)
                    nws.Add(ln02)

                    ' The side lines are reported only when their lengths differ by more than 5,
                    ' which marks the item as tapered for TongHopThanhThep.
                    If Not Eq(ln01.Length, ln02.Length, 5) Then
                        ln1 = ln01
                        ln2 = ln02
                    End If
                    DAI = 0.5 * (pIup.Dist2d(patX1) + pIdn.Dist2d(patX2))

                    ' The fitted outline replaces the rectangle only when combining yields exactly
                    ' one curve. Otherwise the count is printed and the rectangle is kept.
                    nws = Curves.TryCombine(nws, False)
                    If nws.Count = 1 AndAlso TypeOf nws(0) Is Curve Then
                        bds = TryCast(nws(0), Curve)
                        bds.ColorIndex = 3
                    Else
                        Princ("TryCombine result=" & nws.Count, "")
                    End If

                End If
            End If

            Return bds


        End Function

        ''' <summary>
        ''' Shows the "B.BangDau" header block, or a 1890 × 230 rectangle when that block is
        ''' missing, following the cursor through JigTranslation. Anything other than OK returns
        ''' without drawing; the picked point goes to the overload below.
        ''' </summary>
        Sub DrawTable(CauKiens As List(Of CauKienInfor))
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Dim ents As New DBObjectCollection()
            Dim id As ObjectId = Search(db, "B.BangDau", TBType.Block)
            If id <> ObjectId.Null Then
                Dim br As New BlockReference(Point3d.Origin, id)
                ents.Add(br)
            Else
                ents.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
            End If


            Dim pt0 = Point3d.Origin
            Dim smg = ""
            If Jigs.JigTranslation(ents, pt0, "", smg, vbLf & "Xác định điểm: ") <> PromptStatus.OK Then Return


            DrawTable(CauKiens, pt0)
        End Sub

        ''' <summary>
        ''' Draws the header at pt0, then stacks each component below it. Each row block sits 150 to
        ''' the right and is shifted down by its definition height, so consecutive rows do not
        ''' overlap. Components without steels are skipped, and all output goes on layer LA.DUT
        ''' unless noted.
        ''' </summary>
        Sub DrawTable(CauKiens As List(Of CauKienInfor), pt0 As Point3d)
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Dim ents As New DBObjectCollection()
            Dim id As ObjectId = Search(db, "B.BangDau", TBType.Block)
            If id <> ObjectId.Null Then
                Dim br As New BlockReference(Point3d.Origin, id)
                ents.Add(br)
            Else
                ents.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
            End If


            Using ld = Curs.Document.LockDocument
                Try
                    ' Runs before the row and component blocks are searched, so library blocks
                    ' from the embedded drawing are available to those lookups.
                    InitBLocks(db)
                    Using tr = Curs.Start(Nothing)
                        Dim bm = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        Dim displacement = Matrix3d.Displacement(pt0.GetAsVector)
                        For Each ent As Entity In ents
                            ent.TransformBy(displacement)
                            ent.ToDatabase(tr, bm)
                            ent.SetLayer("LA.DUT")
                        Next


                        ' Rows begin 230 below pt0, matching the height of the fallback header
                        ' rectangle.
                        pt0 = New Point3d(pt0.X, pt0.Y - 230, 0)
                        Dim heightofAllTable As Double = 0

                        For Each CauKien In CauKiens
                            If CauKien.Steels.Count = 0 Then
                                Continue For
                            End If
                            Dim ptck = New Point3d(pt0.X, pt0.Y - heightofAllTable, 0)
                            Dim idbck = Search(db, "B.BangDauCK", TBType.Block)
                            Dim brck As BlockReference = If(idbck <> ObjectId.Null, New BlockReference(ptck, idbck), Nothing)

                            Dim heightofTable = 0.0

                            For Each st In CauKien.Steels
                                Dim pt = New Point3d(ptck.X + 150, ptck.Y - heightofTable, 0)

                                st.Convert()
                                Dim id1 As ObjectId = Search(db, st.Block, TBType.Block)

                                If id1 <> ObjectId.Null Then

                                    Dim br As New BlockReference(pt, id1)
                                    br.ToDatabase(tr, bm)
                                    br.SetLayer("LA.DUT")
                                    st.SaveTo(br)
                                    Dim attRes = br.Initial(tr, Nothing)
                                    Dim defHeight = Defs.GetHeight(br, st.Block)
                                    br.TransformBy(Matrix3d.Displacement(New Vector3d(0, -defHeight, 0)))


                                    ' Each attribute is filled with the steel's property named by
                                    ' its tag, and a missing value becomes an empty string.
                                    For Each att As AttributeReference In attRes
                                        Dim value = st.GetProperty(att.Tag)


                                        Dim txt = TryCast(att, DBText)
                                        txt.TextString = If(value IsNot Nothing, value.ToString, "")
                                    Next

                                    Dim __TTTT As String = String.Concat("Preparing set Leg1/Leg2=", If(st.LEG1 IsNot Nothing, st.LEG1.ToString, ""), "/", If(st.LEG2 IsNot Nothing, st.LEG2.ToString, ""))

                                    EDs.WriteLine(__TTTT, "")

                                    If st.LEG1 IsNot Nothing Then
                                        br.Property("leg1", st.LEG1)
                                        Princ("leg1=" & st.LEG1 & st.LEG1.GetType.Name, "")
                                    End If

                                    If st.LEG2 IsNot Nothing Then
                                        br.Property("leg2", st.LEG2)
                                        Princ("leg2=" & st.LEG2 & st.LEG2.GetType.Name, "")
                                    End If

                                    ' Draws a 1740-long line on LA.BT at each row's base point,
                                    ' tagged with the same xdata as the component header.
                                    Dim x = New Line(br.Position, New Point3d(br.Position.X + 1740, br.Position.Y, 0))
                                    x.SetLayer("LA.BT")
                                    x.ToDatabase(tr, bm)
                                    x.AddXdata("MIVELIA.MBD.TTH.BDCK", "B.BangDauCK")

                                    ' The running height moves the next row down by this block's
                                    ' height and later becomes the component header's Height.
                                    heightofTable += defHeight

                                Else
                                    EDs.WriteLine(vbLf & "Không tìm thấy block: " & st.Block, "")
                                End If
                            Next

                            ' The component header gets its name and "Số lượng: " plus the count
                            ' in the matching attributes, and Height is set to the total of its
                            ' rows.
                            If brck IsNot Nothing Then
                                brck.ToDatabase(tr, bm)
                                brck.SetLayer("LA.DUT")
                                Dim attRes = brck.Initial(tr, Nothing)

                                For Each att In attRes
                                    If att.Tag.Any("TenCK") Then
                                        TryCast(att, DBText).TextString = CauKien.TenCK
                                    End If
                                    If att.Tag.Any("SoluongCK") Then
                                        TryCast(att, DBText).TextString = "Số lượng: " & CauKien.SoluongCK
                                    End If
                                Next

                                brck.SetPros("Height", heightofTable)
                                brck.AddXdata("MIVELIA.MBD.TTH.BDCK", "B.BangDauCK")
                            End If

                            ' The next component starts below all rows drawn so far.
                            heightofAllTable += heightofTable
                        Next

                        tr.Commit()
                    End Using
                Catch ex As Exception
                    EDs.WriteLine(vbLf & "Error: " & ex.Message, "")
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' The folder containing the running assembly, where the library drawing is written.
        ''' </summary>
        Function GetPath() As String
            Dim path = System.Reflection.Assembly.GetExecutingAssembly().Location
            Return System.IO.Path.GetDirectoryName(path)
        End Function

        ''' <summary>
        ''' Works only when "Thu vien.dwg" is absent from that folder. It writes the embedded
        ''' resource there, imports it through InitialDWG and deletes the file afterwards. If a file
        ''' by that name already exists, nothing is imported, and an error only prints its message.
        ''' </summary>
        Sub InitBLocks(db As Database)
            Dim fileName = GetPath() & "\Thu vien.dwg"
            EDs.WriteLine(vbLf & "InitBlocks from: " & GetPath() & "\Thu vien.dwg", "")
            If Not File.Exists(fileName) Then
                Try
                    File.WriteAllBytes(fileName, My.Resources.Thu_vien)

                    InitialDWG(fileName, True, True, True)
                    File.Delete(fileName)
                Catch ex As Exception
                    EDs.WriteLine(vbLf & "Error: " & ex.Message, "")
                End Try
            End If
        End Sub
    End Module
End Namespace
