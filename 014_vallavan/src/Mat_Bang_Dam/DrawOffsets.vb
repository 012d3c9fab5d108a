' Turns selected line-type curves into beam-plan dimensions. The id overload of VeTimDam moves the
' picked originals to LA.TRUC, tags them with xdata, and passes in-memory clones to the list
' overload. That overload breaks the clones at crossings and keeps only pieces joined to other
' pieces at both ends. VeMatbangDam then writes one RotatedDimension per kept piece, with text and
' settings from BeamInfor, and hands the new ids to MCRApply.MCR_apply after the commit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_bang_dam
Module DrawOffsets
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)


    Public Sub VeMatbangDam(ByVal cl As BeamInfor)
        Dim doc = Curs.Document
        Dim ed = doc.Editor
        Dim ids = EDs.Select(ed, {0, "*LINE"})
        If ids.Count = 0 Then
            Exit Sub
        End If
        Using doc.LockDocument()
            Try
                Tbls.InitContents()
                Dim db = Curs.Database
                ' Without S.BEAM.DIM100 the command stops before VeTimDam runs, so no selected
                ' curve is moved or tagged.
                Dim dimID = Tbls.Search(db, "S.BEAM.DIM100", Tbls.TBType.DimStyle)
                If dimID = ObjectId.Null Then
                    System.Windows.Forms.MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                    Exit Sub
                End If
                Dim AllCurves = VeTimDam(ids)
                Dim ids1 As New ObjectIdCollection
                Using tr = Curs.Start(Nothing)
                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    For Each cv In AllCurves
                        ' Pieces shorter than 10 get no dimension.
                        If cv.Length < 10 Then
                            Continue For
                        End If
                        Dim ag = cv.StartPoint.GetAngleTo(cv.EndPoint)
                        ' 5.497787143782138 is 7π/4, so isX holds when the piece runs within 45°
                        ' of horizontal either way, assuming ag is in radians from 0 to 2π. For
                        ' example, ag = π lies in the 3π/4 to 5π/4 band and counts as X. isX
                        ' selects both the text from cl.GetTXT and whether CLX or CLY settings are
                        ' saved onto the dimension.
                        Dim isX = ag > 5.497787143782138 OrElse ag < (Math.PI / 4) OrElse ag.Inside((Math.PI / 4) * 3, (Math.PI / 4) * 5)
                        Dim p1 = cv.StartPoint.GetUpperLeft(cv.EndPoint)
                        Dim p2 = cv.StartPoint.GetLowerRight(cv.EndPoint)
                        Dim rd As New RotatedDimension(ag, p1, p2, p1.MidPointTo(p2, 0.5), cl.GetTXT(isX), dimID)
                        Tbls.SetLayer(rd, "LA.DIM")
                        If isX Then
                            cl.CLX.SaveTo(rd)
                        Else
                            cl.CLY.SaveTo(rd)
                        End If

                        Dim h = 0.0
                        ' Same text-height rule as the rebar dimensions, read here from TaoDamWPF:
                        ' Dimtxt becomes the entered value divided by Dimscale when both are
                        ' positive.
                        If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then
                            h = Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
                        End If
                        If h > 0.001 Then
                            rd.Dimtxt = h
                            If rd.Dimscale > 0.001 Then
                                h /= rd.Dimscale
                                rd.Dimtxt = h
                            End If
                        End If

                        ids1.Add(rd.ToDatabase(tr, btr))
                    Next
                    tr.Commit()
                End Using

                ' MCR_apply runs only after Commit, once the dimensions are in the database; False
                ' is passed here, while MDA_Apply passes True.
                MCRApply.MCR_apply(ids1, False)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' True when p1 is nearer the GetUpperLeft result than the GetLowerRight result for p1 and its
    ''' closest point on cv, with cv treated as extended.
    ''' </summary>
    Public Function IsUpperLeft(ByVal p1 As Point3d, ByVal cv As Curve) As Boolean
        Return p1.Dist2d(p1.GetUpperLeft(p1.GetClosestPointTo(cv, True))) < p1.Dist2d(p1.GetLowerRight(p1.GetClosestPointTo(cv, True)))
    End Function
    Public Function VeTimDam(ByVal ids As List(Of ObjectId)) As List(Of Curve)
        Dim mcvs As New List(Of Curve)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim cvs As New List(Of Curve)
            For Each id In ids
                ' Originals move to LA.TRUC and get the MIVELIA.MBD.GRI xdata tag. Only in-memory
                ' clones are split, so the returned curves are not in the drawing. Non-curves are
                ' skipped.
                Dim cv = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                If cv Is Nothing Then Continue For
                cvs.Add(TryCast(cv.Clone, Curve))
                Tbls.SetLayer(cv, "LA.TRUC")
                Xdatas.AddXdata(cv, "MIVELIA.MBD.GRI", {"MIVELIA.MBD.GRI"})
            Next
            mcvs = VeTimDam(cvs)
            tr.Commit()
        End Using
        Return mcvs
    End Function
    ''' <summary>
    ''' Builds regions from dbs and returns a curve from the exploded, recombined edges of the
    ''' largest region by area, or Nothing when no region forms. If this throws, the input itself is
    ''' combined and the largest-area polyline is returned instead.
    ''' </summary>
    Public Function TraceOutsideBoundary(ByVal dbs As DBObjectCollection) As Curve
        Try
            Dim rgs = Region.CreateFromCurves(dbs).ToList.ToList(Of Region)(Nothing)
            Dim cvo As Curve = Nothing
            If rgs.Count > 0 Then
                rgs = rgs.OrderBy(Function(x) x.Area).ToList
                Dim rg = rgs.LastOrDefault
                Dim rgc = Curves.TryCombine(rg.Explode, False)
                cvo = TryCast(rgc(0), Curve)
                If rgc.Count > 0 AndAlso cvo IsNot Nothing Then
                    Return cvo
                End If
            End If
        Catch ex As System.Exception
            Dim plines = Curves.TryCombine(dbs, False).ToList.ToList(Of Polyline)(Nothing).OrderBy(Function(x) x.Area)
            Return plines.LastOrDefault
        End Try
        Return Nothing
    End Function

    Public Function VeTimDam(ByVal mcvs As List(Of Curve)) As List(Of Curve)
        Dim result As New List(Of Curve)
        ' Curves.BreakInSets with tolerance 0.001 splits the clones into pieces, and both counts
        ' are printed through EDs.Princ.
        Dim dbs = Curves.BreakInSets(mcvs, 0.001)
        EDs.Princ("VeTimDam: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count.ToString, "")
        For Each cv In dbs
            ' A piece is kept when each of its ends lies within 0.1 of an end of more than one
            ' piece. The piece always matches itself, so a count of 2 means another piece meets it
            ' there. A stub with one free end counts 1 at that end and is dropped.
            If dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(cv.StartPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(cv.StartPoint), 0, 0.1)).Count > 1 _
                AndAlso dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(cv.EndPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(cv.EndPoint), 0, 0.1)).Count > 1 Then
                ' Kept pieces are marked with colour index 30.
                cv.ColorIndex = 30
                result.Add(cv)
            End If
        Next
        Return result
    End Function
End Module
End Namespace
