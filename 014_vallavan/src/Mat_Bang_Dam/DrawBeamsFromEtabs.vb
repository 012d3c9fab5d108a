' Draws beams from floor data as labelled rotated dimensions in the current AutoCAD space, and
' later re-processes selected beam dimensions. DrawBeams stacks the floors vertically, turns each
' beam into a RotatedDimension, then adds the floor name and grid lines. Fill_Beams_boundaries is
' the follow-up path: it selects dimensions tagged with beam xdata, sends them to Fill_Grid_Beams
' to tag the lines under each beam, then to SplitBeams to cut beams where other beams meet them,
' and passes the result to MCR_apply. Each routine locks the document and commits one transaction
' at its end.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadEx = Autodesk.AutoCAD.Runtime.Exception

Namespace Mat_Bang_Dam
Module DrawBeamsFromEtabs
    ''' <summary>
    ''' Returns one ObjectIdCollection per floor, in the order of fls, holding the dimensions drawn
    ''' for that floor's beams. Empty input or no draw location gives an empty list.
    ''' </summary>
    Public Function DrawBeams(ByVal fls As List(Of SanEtabsWPF)) As System.Collections.Generic.List(Of ObjectIdCollection)
        ' With this active, a failing statement does not abort the method; execution moves on to
        ' the next statement.
        On Error Resume Next
        If fls Is Nothing OrElse fls.Count = 0 Then Return New List(Of ObjectIdCollection)
        Dim bmps = GetLocationForDraw(fls)
        If bmps Is Nothing Then Return New List(Of ObjectIdCollection)
        Dim bmp = bmps(0)
        Dim bmIds As New System.Collections.Generic.List(Of ObjectIdCollection)
        Using tr = Curs.Document.LockDocument()
            ' The limit is one more than the floor count, and the meter is stepped once per floor.
            Dim pm As New ProgressMeter : pm.SetLimit(fls.Count + 1) : pm.Start("Draw Beam:...")
            InitContents()
            '--------------------------------------------------------------------------

            Dim db = Database
            Dim dimBeam = Search(db, "S.BEAM.DIM100", TBType.DimStyle)
            ' A missing dimension style only produces a warning; drawing still continues with the
            ' null style id.
            If dimBeam = ObjectId.Null Then MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")

            Dim dy As Double = DrawItems.dy
            Using trans = StartTransaction(db)
                Dim space = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord) 'Open the Block table record Model space for write

                ' The extents of the first floor are the reference corner for every floor's
                ' displacement.
                Dim FB = GetExtends(fls(0))

                '--------------------------------------------------------------------------
                For I = 0 To fls.Count - 1
                    Threading.Thread.Sleep(10)
                    pm.MeterProgress()
                    Dim Pts = bmp.Move(0, -dy * I, 0)
                    Dim fl = fls(I)
                    Dim gris As New List(Of Curve)
                    ' Moves geometry from the first floor's minimum extents corner to this floor's
                    ' base point.
                    Dim mtrx = Matrix3d.Displacement(FB.MinPoint.GetVectorTo(Pts))
                    ' A floor without beams still gets an empty collection, a name and grids.
                    If fl.FLS.Beams Is Nothing Then
                        fl.FLS.Beams = New List(Of BeamInfor)
                    End If

                    Dim Points As List(Of Point3d) = fl.FLS.Beams.Select(Function(x) x.P01).Union(fl.FLS.Beams.Select(Function(x) x.P02)).ToList
                    Dim BeamIds As New ObjectIdCollection
                    For Each bmI In fl.FLS.Beams
                        With bmI
                            Dim p01 = .P01
                            Dim P02 = .P02
                            ' Beams whose 2D length is within 0.1 of zero are skipped, because
                            ' they cannot form a dimension.
                            If Eq(p01.Dist2d(P02), 0.0R, 0.1) Then Continue For
                            Dim Angle01 = p01.GetAngleTo(P02)
                            ' The dimension spans P01 to P02 at their angle. Its text carries the
                            ' beam name and the B x H section.
                            Dim rd As RotatedDimension = New RotatedDimension(Angle01, p01, P02, p01.MidPointTo(P02, 0.5), .Name & "?-(" & .B & "x" & .H & ")", dimBeam)
                            SetLayer(rd, "LA.DIM")
                            .SaveTo(rd)
                            Dim TextHeight As Double = 0.0R
                            ' The text height comes from the WPF form's text box. A blank,
                            ' non-numeric or tiny value leaves the dimension style's own height.
                            If ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then
                                TextHeight = ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
                            End If
                            If TextHeight > 0.001 Then
                                rd.Dimtxt = TextHeight
                                If rd.Dimscale > 0.001 Then
                                    ' The entered height is divided by Dimscale so that the scaled
                                    ' text matches it. For example, 250 with Dimscale 100 gives
                                    ' Dimtxt 2.5.
                                    TextHeight = TextHeight / rd.Dimscale
                                    rd.Dimtxt = TextHeight
                                End If
                            End If
                            Dim overrided = True
                            ' The dimension is built in source coordinates and only then moved
                            ' into this floor's slot.
                            rd.TransformBy(mtrx)
                            BeamIds.Add(rd.ToDatabase(trans, space))
                        End With
                    Next
                    ' Added for every floor, even when empty, so list positions match floor
                    ' indices.
                    bmIds.Add(BeamIds)
                    'DrawGris
                    Dim mbName = DrawGridsFromEtabs.DrawMBName(fl, FB, Pts)
                    mbName.ToDatabase(trans, space)
                    ' The floor name and the grids use the same base point and matrix as the
                    ' beams.
                    DrawGridsFromEtabs.DrawGrids(fl, mtrx, trans, space)
                Next
                '----------------------------------------------------------
                trans.Commit()
            End Using
            pm.Stop()
        End Using
        Return bmIds
    End Function
    ''' <summary>
    ''' Tags each line-type curve under the given beam dimensions with xdata pointing to its beam
    ''' and moves it to layer LA.TRUC.
    ''' </summary>
    Public Sub Fill_Grid_Beams(ByVal ids As List(Of ObjectId))
        Dim ext = ids.ToCollection.GetExtent
        ' Crossing selection over the combined extents of the dimensions, filtered to entity types
        ' matching *LINE.
        Dim bms = EDs.SelectCrossingPolygon(EDs.ED, ext, {0, "*LINE"})
        Using tr = Curs.Document.LockDocument()
            Dim db = Database
            '---------------------------------------------

            Using trans = StartTransaction(db)
                Dim space = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord) 'Open the Block table record Model space for write
                Dim Beams As New List(Of BeamInfor)
                For Each Id In ids
                    If Id.IsErased Then Continue For
                    Dim rd = TryCast(trans.GetObject(Id, OpenMode.ForWrite), RotatedDimension)
                    If rd Is Nothing OrElse rd.Bounds Is Nothing Then Continue For
                    Dim beami As BeamInfor = BeamInfor.ReadFrom(rd)
                    ' Dimensions with a non-positive section size, or a beam no longer than 10
                    ' units, are ignored.
                    If beami.B <= 0 OrElse beami.H <= 0 OrElse Length(beami.Curve) <= 10 Then Continue For
                    Beams.Add(beami)
                Next
                '-------------------------------------------------------
                Dim beams2 As New List(Of Curve)
                For Each bmi In bms
                    If bmi.IsErased Then Continue For
                    Dim bmr = TryCast(trans.GetObject(bmi, OpenMode.ForWrite), Curve)
                    ' Curves that already carry this application's xdata are skipped, so a curve
                    ' is never re-tagged.
                    If bmr Is Nothing OrElse bmr.Bounds Is Nothing OrElse bmr.GetXDataForApplication("MIVELIA.MBD.GRI") IsNot Nothing Then Continue For
                    beams2.Add(bmr)
                    ' The first beam whose two extension-line points both lie within 1 unit of the
                    ' curve wins.
                    Dim bm = Beams.FirstOrDefault(Function(x) TimGiaoCat.MinDist(x.RD.XLine1Point, bmr, False) < 1 AndAlso TimGiaoCat.MinDist(x.RD.XLine2Point, bmr, False) < 1)
                    If bm IsNot Nothing Then
                        AddXdata(bmr, "MIVELIA.MBD.GRI", {"ByBeam", bm.ObjectId})
                        SetLayer(bmr, "LA.TRUC")
                    End If
                Next
                '-----------------------------------------------------------------------------
                trans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Runs on dimensions carrying the beam xdata. Tagging runs on the original ids before
    ''' SplitBeams replaces them with split pieces.
    ''' </summary>
    Sub Fill_Beams_boundaries()
        Dim doc = AcadApp.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        ' Filter for any dimension type with extended data registered under the beam application
        ' name.
        Dim ids = EDs.Select(ed, {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
        If ids.Count = 0 Then Exit Sub
        Using tr = Curs.Document.LockDocument()
            Try
                Fill_Grid_Beams(ids)
                Dim idc = SplitBeams(ids.ToCollection)
                MCR_apply(idc, False)
            Catch ex As AcadEx
                MessageBox.Show(ex.Message)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Splits each valid beam dimension at the points where other beams touch or cross it. Returns
    ''' the ids of the new pieces plus the ids of unsplit beams. Beams rejected by the filters are
    ''' left out.
    ''' </summary>
    Public Function SplitBeams(ByVal ids As ObjectIdCollection) As ObjectIdCollection
        Dim idc As New ObjectIdCollection
        Using tr = Curs.Document.LockDocument()
            Dim db = Database
            '---------------------------------------------
            Using trans = StartTransaction(db)
                Dim space = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord) 'Open the Block table record Model space for write
                Dim Beams As New List(Of BeamInfor)
                For Each obj In ids
                    Dim Id As ObjectId = obj
                    If Id.IsErased Then Continue For
                    Dim rd = TryCast(trans.GetObject(Id, OpenMode.ForWrite), RotatedDimension)
                    If rd Is Nothing OrElse rd.Bounds Is Nothing Then Continue For
                    Dim beami As BeamInfor = BeamInfor.ReadFrom(rd)
                    If beami.B <= 0 OrElse beami.H <= 0 OrElse Length(beami.Curve) <= 10 Then Continue For
                    Beams.Add(beami)
                Next
                '-------------------------------------------------------
                Dim listPts As List(Of Point3d) = Beams.Select(Function(x) x.P01).Union(Beams.Select(Function(x) x.P02)).ToList
                For Each bmI In Beams
                    With bmI
                        Dim p01 = .P01
                        Dim p02 = .P02
                        If Eq(p01.Dist2d(p02), 1.0R, 0.1) Then Continue For
                        Dim Angle01 = p01.GetAngleTo(p02)
                        Dim rd = .RD
                        ' Endpoints lying on this beam (tolerance 1) but more than 1 unit from
                        ' both of its ends, ordered from P01.
                        Dim beamsInLine As List(Of Point3d) = listPts.Where(Function(x) InsideP(x, p01, p02, 1) AndAlso x.Dist2d(p01) > 1 AndAlso x.Dist2d(p02) > 1).OrderBy(Function(x) x.Dist2d(p01)).ToList
                        Dim bmrs = .Curve
                        ' Intersections of this beam's curve with every other beam's curve, both
                        ' treated as bounded.
                        Dim pts = bmrs.IntersectWith(Beams.Where(Function(x) x.Curve <> .Curve).Select(Function(x) x.Curve).ToList, Intersect.OnBothOperands, 0.001)
                        ' Adds only intersections away from the ends that are not already within 1
                        ' unit of a collected point.
                        beamsInLine.Add(pts.Where(Function(x) x.Dist2d(p01) > 1 AndAlso x.Dist2d(p02) > 1 AndAlso beamsInLine.Any(Function(xx) xx.Dist2d(x) < 1) = False))
                        ' For example, a beam from x=0 to x=6000 with another beam ending at
                        ' x=2500 gives the points 0, 2500, 6000, and so two dimensions.
                        If beamsInLine.Count > 0 Then
                            beamsInLine.Insert(0, p01)
                            beamsInLine.Add(p02)
                            For I = 0 To beamsInLine.Count - 1 - 1
                                ' Segments of 10 units or less produce no piece.
                                If beamsInLine(I).Dist2d(beamsInLine(I + 1)) > 10 Then
                                    ' Each piece is a clone of the original, so it keeps its
                                    ' style, text and layer, and only its extension points change.
                                    Dim nr = TryCast(rd.Clone, RotatedDimension)
                                    nr.XLine1Point = beamsInLine(I)
                                    nr.XLine2Point = beamsInLine(I + 1)
                                    idc.Add(nr.ToDatabase(trans, space))
                                End If
                            Next
                            ' The original is erased only after the pieces replacing it have been
                            ' added.
                            rd.Erase(True)
                        Else
                            ' An unsplit beam keeps its original id in the result.
                            idc.Add(rd.ObjectId)
                        End If
                    End With
                Next
                '-----------------------------------------------------------------------------
                trans.Commit()
            End Using
        End Using
        Return idc
    End Function
End Module
End Namespace
