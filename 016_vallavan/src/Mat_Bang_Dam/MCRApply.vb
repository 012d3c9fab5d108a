' Turns beam dimensions, which are rotated dimensions carrying beam data, into pairs of tagged
' edge curves, and re-applies edited beam specs to them. MCR_apply reads each dimension through
' BeamInfor and reduces it to its text. It appends the two offset curves from GetOffsetBeam, each
' tagged with xdata pointing back to the dimension's handle. It then optionally gathers
' neighbouring dimensions and edges, trims crossings and extends ends. MCRSync locks the document
' and calls RMC_Update, which erases the old edges, writes the new specs and calls MCR_apply
' inside its own open transaction, so MCR_apply's transaction is nested in it.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.MyCommands

Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports taodamwpf = vallavan.MyCommands.taodamwpf

Namespace Mat_Bang_Dam
Module MCRApply

    Public Function MCR_apply(ids As ObjectIdCollection, find_outside As Boolean) As List(Of ObjectId)

        Dim LayerMIA = LA_BT()
        Dim outs As List(Of ObjectId) = New List(Of ObjectId)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Princ("MCR_apply: ids=" & ids.Count)
        ' An empty input returns an empty list before any transaction, trim, extend or console
        ' step runs.
        If ids.Count < 1 Then Return outs
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim cs = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each ctl As ObjectId In ids
                Dim rd = TryCast(tr.GetObject(ctl, OpenMode.ForWrite, False, True), RotatedDimension)
                If rd Is Nothing Then Continue For
                If rd.Bounds Is Nothing Then Continue For
                ' Dimensions measuring under 10, and beams with width B of 1 or less, get neither
                ' edges nor format changes.
                If rd.Measurement < 10 Then Continue For
                Dim btb As BeamInfor = BeamInfor.ReadFrom(rd)
                If btb.B <= 1 Then Continue For
                ' Suppressing both dimension-line halves and both extension lines leaves only the
                ' dimension text visible.
                rd.Dimsd1 = True
                rd.Dimsd2 = True
                rd.Dimse1 = True
                rd.Dimse2 = True
                ' For example, B=300, Dx=150, Dimtsz=2 and Dimscale=50 give 300-150+0.5*2*50=200.
                ' The gap becomes max(old gap, 250), so it only ever grows.
                Dim deltaGap = btb.B - btb.Dx + 0.5 * rd.Dimtsz * rd.Dimscale
                rd.Dimgap = Math.Max(rd.Dimgap, deltaGap + 50)

                ' The dimension id goes into the result before its curves, so outs mixes
                ' dimensions and edges. It keeps the dimension even when the curve count check
                ' below skips it.
                outs.Add(ctl)

                Dim collinearLine As Boolean

                collinearLine = False


                If collinearLine Then

                    btb.Curve.ConvertToList.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
                    btb.CLeft.ConvertToList.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
                    btb.CRight.ConvertToList.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)

                Else


                    Dim cvs As List(Of Curve) = GetOffsetBeam(rd)
                    If ids.Count < 3 Then Princ("MCR_apply: cvs=" & cvs.Count)
                    ' Anything other than exactly the left and right edge is dropped without
                    ' appending curves.
                    If cvs.Count <> 2 Then Continue For
                    For Each e As Curve In cvs
                        e.ColorIndex = 256
                        Tbls.SetLayer(e, LayerMIA)
                        ' GetMIAAndCTLbyCTL and TryToDeleteConnections read this back-link (xdata
                        ' item 1) to find which dimension owns an edge.
                        Xdatas.AddXdata(e, "MIVELIA.MBD.BEA.MIA", rd.Handle)
                        outs.Add(cs.AppendEntity(e))
                        tr.AddNewlyCreatedDBObject(e, True)
                    Next e

                End If

            Next ctl
            ' Committing before the post-processing lets the crossing trim and extend steps see
            ' the newly appended edges.
            tr.Commit()
        End Using

        If find_outside Then
            outs.AddIfs(GetMIAAndCTLbyCTL(ids.ToList))
        End If
        ' Trimming runs on every collected id, the dimensions included. The crossing result then
        ' feeds the extend step.
        Dim idscb As ObjectIdCollection = UTCrossing.UT_CrossingTrim(outs)
        FCExtends.FCIDS(idscb, find_outside)
        NoiDauDamConsole.FillTheConsole(ids.ToList)
        Return outs
    End Function
    ''' <summary>
    ''' Returns the given dimensions plus every tagged dimension whose extension-line origin lies
    ''' within 3 units of one of theirs, plus the edge curves linked to those neighbours.
    ''' </summary>
    Public Function GetMIAAndCTLbyCTL(idsctl As List(Of ObjectId)) As List(Of ObjectId)
        GetMIAAndCTLbyCTL = New List(Of ObjectId)
        If idsctl.Count = 0 Then Return GetMIAAndCTLbyCTL

        Dim ed As Editor = Curs.Editor
        Dim ctls As List(Of ObjectId) = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")
        Dim mias As List(Of ObjectId) = SelectAll(ed, 0, "*LINE", -3, 1001, "MIVELIA.MBD.BEA.MIA")

        Dim cts As List(Of Point3dCollection) = New List(Of Point3dCollection)

        Using tr As Transaction = idsctl(0).Database.TransactionManager.StartTransaction()

            Dim dic As Dictionary(Of ObjectId, ObjectId) = New Dictionary(Of ObjectId, ObjectId)
            Dim ctlrds As List(Of RotatedDimension) = New List(Of RotatedDimension)

            For Each mia As ObjectId In mias
                Dim cv = TryCast(tr.GetObject(mia, OpenMode.ForRead), Curve)
                ' Zero-length edges and edges whose back-link is null or erased are left out of
                ' the edge-to-dimension map.
                If cv Is Nothing OrElse Length(cv) <= 0 Then Continue For
                If cv.GetXDataForApplication("MIVELIA.MBD.BEA.MIA") Is Nothing Then Continue For

                Dim idctl = Xdatas.IDNth(cv, 1, "MIVELIA.MBD.BEA.MIA")
                If idctl = ObjectId.Null OrElse idctl.IsErased Then Continue For
                dic.Add(mia, idctl)
            Next

            For Each ctl In ctls
                Dim rd = TryCast(tr.GetObject(ctl, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing Then Continue For
                ' Neighbour candidates must measure more than 1.
                If rd.Measurement <= 1 Then Continue For
                ctlrds.Add(rd)
            Next

            For Each ctl In idsctl
                Dim ctlrd = TryCast(tr.GetObject(ctl, OpenMode.ForRead), RotatedDimension)
                If ctlrd Is Nothing Then Continue For

                GetMIAAndCTLbyCTL.Add(ctl)

                ' Compares all four pairings of origins. For example, a neighbour starting at
                ' (1000,2) beside one ending at (1000,0) is 2 apart and qualifies.
                For Each rd As RotatedDimension In ctlrds.Where(
                    Function(x) Maths.Min({Coords.Dist2d(x.XLine1Point, ctlrd.XLine1Point),
                    Coords.Dist2d(x.XLine1Point, ctlrd.XLine2Point),
                    Coords.Dist2d(x.XLine2Point, ctlrd.XLine1Point),
                    Coords.Dist2d(x.XLine2Point, ctlrd.XLine2Point)}) < 3
                )

                    GetMIAAndCTLbyCTL.AddIf(rd.ObjectId)

                    ' Scans the whole map per neighbour to collect every edge whose back-link is
                    ' that dimension.
                    For Each item In dic.Where(Function(x) x.Value = rd.ObjectId)
                        GetMIAAndCTLbyCTL.AddIf(item.Key)
                    Next
                Next

            Next
        End Using
    End Function
    ''' <summary>
    ''' Returns the beam's left and right offset curves, set to ByLayer colour (256) and placed on
    ''' the beam layer. Returns an empty list for null or boundless dimensions or those under 10.
    ''' </summary>
    Public Function GetOffsetBeam(rd As RotatedDimension) As List(Of Curve)

        GetOffsetBeam = New List(Of Curve)

        If rd Is Nothing OrElse rd.Bounds Is Nothing OrElse rd.Measurement < 10 Then
            Return GetOffsetBeam
        End If

        Dim btb As BeamInfor = BeamInfor.ReadFrom(rd)

        Dim CLeft = btb.CLeft
        CLeft.ColorIndex = 256
        SetLayer(CLeft, LA_BT())
        GetOffsetBeam.Add(CLeft)


        Dim CRight = btb.CRight
        CRight.ColorIndex = 256
        SetLayer(CRight, LA_BT())
        GetOffsetBeam.Add(CRight)
    End Function

End Module

Module MCRSyncs
    Public Sub MCRSync(beam As BeamInfor)
        Dim idscb As List(Of ObjectId) = MyCommands.taodamwpf.SelectedSet
        Princ(vbLf & "MCRSync: Preparing to Sync: ids=" & idscb.Count)
        ' With nothing selected, no document lock is taken and nothing changes.
        If idscb.Count <= 0 Then Exit Sub
        Dim curDoc As Document = EDs.DOC()
        Using dos = curDoc.LockDocument()
            RMC_Update(idscb, beam)
        End Using

    End Sub
    Public Function RMC_Update(IDS As List(Of ObjectId), beam As BeamInfor) As Dictionary(Of BeamInfor, ObjectIdCollection)
        Dim ed As Editor = Curs.Editor
        ' All tagged edge curves, arcs included, are loaded once and shared by every dimension
        ' processed below.
        Dim idsALINES As List(Of ObjectId) = SelectAll(ed, 0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.BEA.MIA")
        Dim idsCTLs As List(Of ObjectId) = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")

        Dim Err_Objs As List(Of ObjectId) = New List(Of ObjectId)
        RMC_Update = New Dictionary(Of BeamInfor, ObjectIdCollection)


        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            ' Edges are opened for write because TryToDeleteConnections reshapes neighbours and
            ' erases the dimension's own edges.
            Dim ALINES As List(Of Curve) = DBObjectCollections.ToList(Of Curve)(idsALINES, tr, OpenMode.ForWrite)
            Dim lstDimBeams As List(Of BeamInfor) = New List(Of BeamInfor)
            ' Snapshot of all tagged beams measuring over 1, used to pull connected edges back to
            ' the other beam's axis.
            For Each CTL In idsCTLs
                Dim rd As RotatedDimension = TryCast(tr.GetObject(CTL, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement <= 1 Then Continue For
                lstDimBeams.Add(BeamInfor.ReadFrom(rd))
            Next
            For Each IDX In IDS
                Dim tu As Entity = TryCast(tr.GetObject(IDX, OpenMode.ForWrite, True, True), Entity)

                If tu Is Nothing OrElse tu.Bounds Is Nothing Then Continue For
                Dim rd As RotatedDimension = TryCast(tu, RotatedDimension)
                If rd IsNot Nothing Then
                    Dim btb As BeamInfor = BeamInfor.ReadFrom(rd)

                    TryToDeleteConnections(btb, ALINES, lstDimBeams)

                    ' Compared before the overwrite below, with a tolerance of 0.1, so it records
                    ' whether height or width actually changes.
                    Dim changeSpec = Not Maths.Eq(beam.H, btb.H, 0.1) OrElse Not Maths.Eq(beam.B, btb.B, 0.1)
                    ' An empty name or a non-positive width or height keeps the existing value,
                    ' but Thick is always copied.
                    If beam.Name <> "" Then btb.Name = beam.Name
                    If beam.B > 0 Then btb.B = beam.B
                    If beam.H > 0 Then btb.H = beam.H
                    btb.Thick = beam.Thick

                    If beam.Dx <> btb.Dx AndAlso Not beam.Dx.Any("varies") Then btb.Dx = beam.Dx
                    Dim deltaGap = btb.B - btb.Dx + 0.5 * rd.Dimtsz * rd.Dimscale
                    ' Places the dimension line at the midpoint of the two origins, offset by
                    ' deltaGap at 90° to the left of XLine1→XLine2. For example, origins (0,0) and
                    ' (1000,0) with a gap of 200 give (500,200).
                    rd.DimLinePoint = rd.XLine1Point.MidPointTo(rd.XLine2Point, 0.5).Polar(rd.XLine1Point.GetAngleTo(rd.XLine2Point) + Math.PI / 2, deltaGap)

                    ' AndAlso binds tighter than OrElse, so text is rewritten when both sizes are
                    ' positive or the spec changed.
                    If btb.B > 0 AndAlso btb.H > 0 OrElse changeSpec Then
                        rd.DimensionText = btb.GetTXT
                    End If

                    btb.SaveTo(rd)
                End If
            Next

            ' Every passed id is rebuilt with outside search on; MCR_apply skips the ids that are
            ' not dimensions.
            MCR_apply(IDS.ToCollection, True)
            tr.Commit()
        End Using

    End Function
    ''' <summary>
    ''' For each edge of this beam whose midpoint lies within 1000 of its axis, reshapes every other
    ''' live curve touching it within 1.0, then erases the edge.
    ''' </summary>
    Public Sub TryToDeleteConnections(ctl As BeamInfor, ByRef miascvs As List(Of Curve), rds As List(Of BeamInfor))

        For Each mia As Curve In miascvs.Where(Function(x) Xdatas.IDNth(x, 1, "") = ctl.ObjectId AndAlso MinDist(x.MidPoint, ctl.Curve, False) < 1000)

            For Each cv As Curve In miascvs.Where(Function(x) Not x.IsErased AndAlso x IsNot mia AndAlso Curves.IsConnectedTo(x, mia, 1.0))

                Dim clist As List(Of Point3d) = New List(Of Point3d)
                clist.Add(cv.StartPoint)
                clist.Add(cv.EndPoint)
                ' Keeps the curve ends lying within 0.1 of the edge being removed.
                Dim cc As List(Of Point3d) = clist.Where(Function(x) Maths.Eq(MinDist(x, mia, False), 0, 0.1)).ToList

                ' Curves touching with neither end, or with both ends, are left unchanged.
                If cc.Count <> 1 Then Continue For

                Dim pt As Point3d = cc(0)
                Dim pt2 As Point3d = Coords.Far(pt, cv.StartPoint, cv.EndPoint)

                ' Rewrites the curve so its touching end comes first and its far end second,
                ' giving MCRTryExtend a known end to move.
                Coords.Set(cv, New Point3dCollection From {pt, pt2})

                Dim brs = rds.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(cv, 1, ""))
                If brs IsNot Nothing Then
                    ' If the curve belongs to another beam, the target becomes the point on the
                    ' extended curve closest to that beam's nearer axis end.
                    pt = Coords.Near(pt, brs.Curve.StartPoint, brs.Curve.EndPoint).GetClosestPointTo(cv, True)
                End If

                MCRTryExtend(cv, pt)

            Next

            ' Erasing after the loop keeps the edge usable for the distance checks above. The
            ' IsErased filter then keeps it out of later passes.
            mia.Erase()

        Next

    End Sub

End Module
End Namespace
