' Draws beam plans as labelled rotated dimensions and then prepares those dimensions for later
' steps. DrawBeams stacks one plan per input item vertically below a start point. Each beam
' becomes a dimension that stores its own beam data, and the function returns one id collection
' per item in input order. Fill_Beams_boundaries is the follow-up entry point: it selects tagged
' beam dimensions, runs Fill_Grid_Beams to link axis curves lying along a beam, then SplitBeams to
' cut beams where other beams meet them, and passes the resulting ids to MCR_apply.
' Fill_Grid_Beams and SplitBeams use the same filter: B and H above zero and a curve longer than
' 10.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
    Module DrawBeamsFromEtabs
        ''' <summary>
        ''' Only the first point from GetLocationForDraw is used, as the anchor of the first plan;
        ''' each later plan is placed further down from it.
        ''' </summary>
        Public Function DrawBeams(fls As List(Of SanEtabsWPF)) As List(Of ObjectIdCollection)
            ' Under On Error Resume Next a statement that raises an error is skipped and execution
            ' goes on with the next one, so one failing beam does not stop the remaining plans.
            On Error Resume Next
            If fls Is Nothing OrElse fls.Count = 0 Then
                Return New List(Of ObjectIdCollection)
            End If
            Dim lsLocations As List(Of Point3d) = GetLocationForDraw(fls)
            If lsLocations Is Nothing Then
                Return New List(Of ObjectIdCollection)
            End If
            Dim ptStart As Point3d = lsLocations(0)

            Dim result As New List(Of ObjectIdCollection)

            Using Curs.Document.LockDocument()
                ' Prepare
                Dim pm As New Autodesk.AutoCAD.Runtime.ProgressMeter()
                pm.SetLimit(fls.Count + 1)
                pm.Start("Draw Beam:...")
                Dim blkrec_tgt As BlockTableRecord = Nothing
                InitContents()
                Dim db As Database = Curs.Database
                Dim dimStyleId As ObjectId = Search(db, "SDIM25", TBType.DimStyle)
                ' When the style is missing the message is shown, but drawing still goes on with
                ' ObjectId.Null as the style id.
                If dimStyleId = ObjectId.Null Then
                    MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                End If
                Dim ybeam As Double = dy
                Using tr As Transaction = Curs.StartTransaction(db)
                    blkrec_tgt = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    '----------------------------------------------------------------------------------------------
                    Dim ext As Extents3d = GetExtends(fls(0))

                    For i As Integer = 0 To fls.Count - 1
                        Threading.Thread.Sleep(10)
                        pm.MeterProgress()
                        ' Plan i goes ybeam*i below the start point, e.g. with ybeam 20000 the
                        ' third plan (i = 2) sits 40000 below ptStart.
                        Dim ptLoc As Point3d = ptStart.Move(0, -ybeam * i, 0)
                        Dim fl As SanEtabsWPF = fls(i)
                        Dim boundary As New List(Of Curve)
                        ' Moves the extents' lower-left corner onto ptLoc; the beams and grids of
                        ' this plan are shifted by this same matrix, and the name text is placed
                        ' from the same ext and ptLoc.
                        Dim matTrans As Matrix3d = Matrix3d.Displacement(ext.MinPoint.GetVectorTo(ptLoc))

                        If fl.FLS.Beams Is Nothing Then
                            fl.FLS.Beams = New List(Of BeamInfor)
                        End If
                        For Each be In fl.FLS.Beams
                        Next

                        Dim lsPoints As List(Of Point3d) = (From x In fl.FLS.Beams Select x.P01).Union(From x In fl.FLS.Beams Select x.P02).ToList

                        Dim blkrec As ObjectIdCollection = New ObjectIdCollection
                        For Each ctv In fl.FLS.Beams
                            Dim p11 As Point3d = ctv.P01
                            Dim p12 As Point3d = ctv.P02
                            ' Beams less than 0.1 long in plan are skipped, since they give no
                            ' direction for the dimension.
                            If Maths.Eq(p11.Dist2d(p12), 0, 0.1) Then Continue For
                            Dim ag = p11.GetAngleTo(p12)
                            ' The dimension runs from P01 to P02 along the beam angle, with its
                            ' line through the midpoint and the text "Name?-(BxH)".
                            Dim rtd As New RotatedDimension(ag, p11, p12, p11.MidPointTo(p12, 0.5), ctv.Name & "?-(" & ctv.B & "x" & ctv.H & ")", dimStyleId)
                            rtd.SetLayer(mdl_setup_sxcad.LA_DIM)
                            ' SaveTo stores the beam data on the dimension; BeamInfor.ReadFrom
                            ' reads it back in Fill_Grid_Beams and SplitBeams.
                            ctv.SaveTo(rtd)

                            ' Thay đổi chiều cao chữ
                            Dim th As Double = 0
                            ' Empty or non-numeric input converts to 0, which leaves the style's
                            ' text height unchanged.
                            If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then
                                th = Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
                            End If
                            If th > 0.001 Then
                                rtd.Dimtxt = th
                                ' Dividing by Dimscale keeps the printed height at the typed
                                ' value: typed 250 with Dimscale 100 gives Dimtxt 2.5.
                                If rtd.Dimscale > 0.001 Then
                                    th /= rtd.Dimscale
                                    rtd.Dimtxt = th
                                End If
                            End If
                            Dim kq As Boolean = True
                            rtd.TransformBy(matTrans)
                            blkrec.Add(rtd.ToDatabase(tr, blkrec_tgt))
                        Next
                        ' A collection is added even for a plan with no beams, so result(i) always
                        ' matches fls(i).
                        result.Add(blkrec)
                        ' vẽ tên matbang dầm
                        Dim tDB1 As DBText = DrawMBName(fl, ext, ptLoc)
                        tDB1.ToDatabase(tr, blkrec_tgt)
                        DrawGrids(fl, matTrans, tr, blkrec_tgt)
                    Next

                    ''' Commit changes
                    tr.Commit()
                End Using
                pm.Stop()
            End Using
            Return result

        End Function

        Sub Fill_Grid_Beams(ids As List(Of ObjectId))
            Dim ext As Extents3d = ids.ToCollection.GetExtent
            ' Crossing selection over the beams' extents, filtered to entity types whose DXF name
            ' ends in LINE; these curves are the candidate axes.
            Dim idsby As List(Of ObjectId) = SelectCrossingPolygon(ED(), ext, New Object() {0, "*LINE"})
            Using Curs.Document.LockDocument()
                Dim db As Database = Curs.Database
                Using tr As Transaction = Curs.StartTransaction(db)
                    Dim blkrec_tgt = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim beams As New List(Of BeamInfor)
                    For Each id In ids
                        If id.IsErased Then Continue For
                        Dim RD = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                        ' Only rotated dimensions with valid bounds are read as beams.
                        Dim kq = RD IsNot Nothing AndAlso RD.Bounds.HasValue
                        If Not kq Then Continue For
                        Dim beam As BeamInfor = BeamInfor.ReadFrom(RD)
                        ' Không tính những dầm nhỏ
                        If beam.B <= 0 OrElse beam.H <= 0 Then Continue For
                        ' Hoặc những dầm ngắn
                        If Curves.Length(beam.Curve) <= 10 Then Continue For
                        beams.Add(beam)
                    Next

                    '' duyệt trên những trục
                    Dim lsTruc As New List(Of Curve)
                    For Each idh In idsby
                        If idh.IsErased Then Continue For
                        Dim truc = TryCast(tr.GetObject(idh, OpenMode.ForWrite), Curve)
                        ' Curves already tagged with "MIVELIA.MBD.GRI" are skipped, so running again
                        ' leaves earlier tags unchanged.
                        Dim kq = truc Is Nothing OrElse Not truc.Bounds.HasValue OrElse truc.GetXDataForApplication("MIVELIA.MBD.GRI") IsNot Nothing
                        If kq Then Continue For
                        lsTruc.Add(truc)
                        ' tìm cái dầm theo vị trí của trục này
                        Dim byy As BeamInfor = beams.FirstOrDefault(Function(x)
                                                                        Return TimGiaoCat.MinDist(x.RD.XLine1Point, truc, False) < 1 AndAlso TimGiaoCat.MinDist(x.RD.XLine2Point, truc, False) < 1
                                                                    End Function)
                        If byy IsNot Nothing Then
                            ' The tag stores the beam's ObjectId and also makes later runs skip
                            ' this curve.
                            truc.AddXdata("MIVELIA.MBD.GRI", "ByBeam", byy.ObjectId)
                            truc.SetLayer(mdl_setup_sxcad.LA_TRUC)
                        End If
                    Next

                    tr.Commit()
                End Using
            End Using
        End Sub

        Sub Fill_Beams_boundaries()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            ' Only dimensions that carry XData for "MIVELIA.MBD.BEA" are picked.
            Dim lsb As List(Of ObjectId) = EDs.Select(ed, New Object() {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
            ' Nothing to do when no tagged beam dimensions are selected.
            If lsb.Count = 0 Then Return
            Using Curs.Document.LockDocument()
                Try
                    ' Axes are tagged before splitting, so their stored ids refer to the beams as
                    ' they were before SplitBeams erased and replaced any of them.
                    Fill_Grid_Beams(lsb)

                    Dim lsNew As ObjectIdCollection = SplitBeams(lsb.ToCollection)
                    MCR_apply(lsNew, False)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MessageBox.Show(ex.Message)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Returns the ids of the new pieces for split beams and the original ids for beams left
        ''' whole; dimensions rejected by the filter are not returned.
        ''' </summary>
        Function SplitBeams(ids As ObjectIdCollection) As ObjectIdCollection
            Dim rsids As New ObjectIdCollection
            Using Curs.Document.LockDocument()
                Dim db As Database = Curs.Database
                Using tr As Transaction = Curs.StartTransaction(db)
                    Dim blkrec_tgt = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim beams As New List(Of BeamInfor)
                    For Each id As ObjectId In ids
                        If id.IsErased Then Continue For
                        Dim RD = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                        Dim kq = RD IsNot Nothing AndAlso RD.Bounds.HasValue
                        If Not kq Then Continue For
                        Dim beam As BeamInfor = BeamInfor.ReadFrom(RD)
                        ' Không tính những dầm nhỏ
                        If beam.B <= 0 OrElse beam.H <= 0 Then Continue For
                        ' Hoặc những dầm ngắn
                        If Curves.Length(beam.Curve) <= 10 Then Continue For
                        beams.Add(beam)
                    Next
                    ' thử chia dầm
                    ' tìm giao cắt với dầm khác
                    Dim lsp As List(Of Point3d) = (From x In beams Select x.P01).Union(From x In beams Select x.P02).ToList
                    For Each bm In beams
                        Dim p11 = bm.P01
                        Dim p12 = bm.P02
                        If Maths.Eq(p11.Dist2d(p12), 1, 0.1) Then Continue For
                        Dim ag = p11.GetAngleTo(p12)
                        Dim rtd = bm.RD
                        ' Endpoints of other beams that lie on this beam within 1 unit and more
                        ' than 1 from either end, ordered by distance from P01.
                        Dim lsPointsOK As List(Of Point3d) = (From x In lsp Where InsertSteelBlocks.InsideP(x, p11, p12, 1) AndAlso x.Dist2d(p11) > 1 AndAlso x.Dist2d(p12) > 1 Order By x.Dist2d(p11)).ToList
                        Dim crv = bm.Curve
                        ' Crossings of this beam with every other beam's curve, found on both
                        ' curves at a tolerance of 0.001.
                        Dim lsj As List(Of Point3d) = Curves.IntersectWith(crv, (From x In beams Where (x.Curve <> bm.Curve) Select x.Curve).ToList, Intersect.OnBothOperands, 0.001)
                        '' Lọc ra những điểm khoảng cách lớn hơn 1
                        lsPointsOK.Add((From x In lsj Where x.Dist2d(p11) > 1 AndAlso x.Dist2d(p12) > 1 AndAlso Not lsPointsOK.Any(Function(y) y.Dist2d(x) < 1)))
                        '' nếu không có điểm nào trong đó
                        '' thì bỏ qua
                        If lsPointsOK.Count > 0 Then
                            ' Example: beam from (0,0) to (100,0) with a break at (40,0) gives the
                            ' list 0, 40, 100 and the pieces 0–40 and 40–100.
                            lsPointsOK.Insert(0, p11)
                            lsPointsOK.Add(p12)
                            For i = 0 To lsPointsOK.Count - 1 - 1
                                ' Pieces of 10 or less are dropped: a break at (5,0) on that beam
                                ' keeps only the piece 5–100.
                                If lsPointsOK(i).Dist2d(lsPointsOK(i + 1)) > 10 Then
                                    ' The clone keeps the original's text, style and stored beam
                                    ' data; only its extension-line points are moved to the
                                    ' piece's ends.
                                    Dim rtd1 = TryCast(rtd.Clone, RotatedDimension)

                                    rtd1.XLine1Point = lsPointsOK(i)
                                    rtd1.XLine2Point = lsPointsOK(i + 1)
                                    rsids.Add(rtd1.ToDatabase(tr, blkrec_tgt))
                                End If
                            Next
                            ' The original is erased once its pieces have been added.
                            rtd.Erase(True)
                        Else
                            ' A beam with no break points keeps its own id in the result.
                            rsids.Add(rtd.ObjectId)
                        End If


                    Next

                    ' cat lai dam
                    tr.Commit()
                End Using
            End Using
            Return rsids
        End Function
    End Module
End Namespace
